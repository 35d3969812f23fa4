Imports System.IO
Imports System.Xml
Public Class clsFadeShineForm

    ''' <summary>
    ''' Kapatılacak Formu Belli bir oranda kapat.
    ''' </summary>
    ''' <param name="oForm">Kapatılacak Form</param>
    ''' <param name="nFade">Kapanış Oranı</param>
    Public Sub FadeForm(ByVal oForm As Form, ByVal nFade As Integer)

        ' Counts down by 7 from g_nShine times 10; nFade is in percent, since opacity is nX / 100.
        For nX As Integer = (g_nShine * 10) To nFade Step -7
            oForm.Opacity = nX / 100

            ' Sleep blocks the message loop, so the form must repaint here or no step would show.
            oForm.Refresh()
            System.Threading.Thread.Sleep(99)
        Next
    End Sub
    ''' <summary>
    ''' Açılacak Formu belli bir oranda aç.
    ''' </summary>
    ''' <param name="oForm">Açılacak Form</param>
    ''' <param name="nShine">Açılış Oranı</param>
    Public Sub ShineForm(ByVal oForm As Form, ByVal nShine As Integer)

        oForm.Show()
        ' For nShine 10 the steps are 10, 17 ... 94, so opacity stops at 0.94.
        For nX As Integer = 10 To (nShine * 10) Step 7
            oForm.Opacity = nX / 100
            oForm.Refresh()
            System.Threading.Thread.Sleep(99)
        Next
    End Sub
End Class
Public Class clsGetXmlCheckVers
    Public Function GetXMLCheckVers() As Boolean
        'dostversion.xml dosyasındaki bilgileri okur
        'New Version bilgisini Application ın şuanki versiyonundan yüksek ise versiyon hakkında bilgi verir.
        'True yada False döndürür
        Try
            Dim oXml As New XmlDocument()
            Dim oSettings As New XmlReaderSettings()
            ' A DTD in the file throws, and the catch returns False.
            oSettings.DtdProcessing = DtdProcessing.Prohibit
            Using oReader As XmlReader = XmlReader.Create("http://download.dostprogram.example/download/prog/dostversion.xml", oSettings)
                oXml.Load(oReader)
            End Using

            Dim main, secondary, build, revision As Single
            ' Only the last child's numbers are kept; a missing element throws, giving False.
            For Each xNode As XmlNode In oXml.Item("versions")
                main = Val(xNode.Item("main").InnerXml)
                secondary = Val(xNode.Item("secondary").InnerXml)
                build = Val(xNode.Item("build").InnerXml)
                revision = Val(xNode.Item("revision").InnerXml)
            Next
            ' True only means the check ran, whether or not a newer version exists.
            GetXMLCheckVers = True

            If My.Application.Info.Version < New System.Version(main, secondary, build, revision) Then
                MsgBox("Prisavik programının yeni versiyonunu www.dostprogram.example adresinden yükleyebilirsiniz.", vbOKOnly Or vbInformation, "Yeni Versiyon")
                Exit Function
            End If
        Catch ex As Exception
            GetXMLCheckVers = False
        End Try
    End Function
End Class
