Imports Microsoft.Win32

''' <summary>
''' The rules the jobs rest on: GetData's reading position, clsRegEdit's key paths and the popup's
''' layout.
''' </summary>
Public Class RulesTests

    ''' <summary>
    ''' GetData wraps at both ends of each type's ID range, and saves the ID it read where the
    ''' program's start reads it back.
    ''' </summary>
    <Theory>
    <InlineData("Y", 6237, 0, 1)>
    <InlineData("Y", 6237, 2, 1)>
    <InlineData("Y", 1, 1, 6237)>
    <InlineData("D", 0, 0, 6238)>
    <InlineData("D", 8236, 0, 6238)>
    <InlineData("D", 8236, 2, 6238)>
    <InlineData("D", 6238, 1, 8236)>
    Public Sub GetDataWrapsAtTheEndsOfTheTypesRange(ByVal sType As String, ByVal nPosition As Integer, ByVal nBeforeNext As Byte, ByVal nExpectedID As Integer)
        Run(Sub()
                Dim oMain As frmAH = Start()
                g_sMessageType = sType
                Dim oRead As New clsReadData
                oRead.FillMenuCombo()
                g_nMessageIDY = nPosition
                g_nMessageIDD = nPosition
                Dim sMessage As String = oRead.GetData(nBeforeNext)
                Assert.Contains("Örnek " & nExpectedID & ":", sMessage)
                Assert.Equal(nExpectedID.ToString, Param("MessageID" & sType))
                Assert.Equal(nExpectedID - IIf(sType = "D", 6238, 1), oMain.mnuOrder.SelectedIndex)
            End Sub)
    End Sub

    ''' <summary>
    ''' Order "K" reads one of the seven least-viewed messages of the type.
    ''' </summary>
    <Fact>
    Public Sub OrderKPicksALeastViewedMessage()
        Run(Sub()
                Start()
                g_sOrderType = "K"
                Scalar("update tbl_Message set MessageVisible = 1 where MessageType = 'Y' and MessageID > 8")
                Dim oRead As New clsReadData
                oRead.GetData(0)
                Assert.InRange(g_nMessageIDY, 1, 8)
                Assert.Equal(1L, Scalar("select MessageVisible from tbl_Message where MessageID = " & g_nMessageIDY))
                Assert.Equal(1L, Scalar("select count(*) from tbl_Message where MessageID <= 8 and MessageVisible = 1"))
            End Sub)
    End Sub

    <Fact>
    Public Sub RegEditWritesWhereItsKeysSay()
        Run(Sub()
                Dim oRegEdit As New clsRegEdit
                Assert.True(oRegEdit.WriteRegKeyAndValue("Prisavik", "B", "C", "", "Name", "x"))
                Assert.Equal("x", Registry.CurrentUser.OpenSubKey("SOFTWARE\Prisavik\B\C\Name").GetValue("Name"))
                Assert.True(oRegEdit.WriteRegKeyAndValue("Prisavik", "B", "C", "D", "Name", "y"))
                Assert.Equal("y", oRegEdit.GetRegKeyValue("B\C\D\Name", "Name"))
                Assert.True(oRegEdit.WriteRegKeyAndValue("Prisavik", "B", "C", "D", "Start", "z", True))
                Assert.Equal("z", oRegEdit.GetRegKeyValue("Prisavik\B\C\D", "Start", True))
                Assert.True(oRegEdit.DeleteRegSubKey("Prisavik\B\C\D", "Start"))
                Assert.Equal("", oRegEdit.GetRegKeyValue("B\C\D", "Start"))
                Assert.Equal("y", oRegEdit.GetRegKeyValue("B\C\D\Name", "Name"))
                Assert.True(oRegEdit.DeleteRegSubKey("Prisavik\B"))
                Assert.Null(Registry.CurrentUser.OpenSubKey("SOFTWARE\Prisavik\B"))
                Assert.False(oRegEdit.DeleteRegSubKey("Prisavik\B"))
            End Sub)
    End Sub

    ''' <summary>
    ''' The popup's height is the sum GetImageHeight makes: 23 px, the caption and 7 px, the body and
    ''' 7 px, then the link, which SetImageText draws at the bottom.
    ''' </summary>
    <Fact>
    Public Sub ThePopupIsAsHighAsItsParts()
        Run(Sub()
                Dim oMain As frmAH = Start()
                oMain.GetMessage(0)
                oMain.ShowOpenPictureAndText()
                Dim oPopup As frmPrisavik = Popup()
                Dim nWidth As Integer = oPopup.Width - 1
                Dim oGraphics As Graphics = Graphics.FromImage(oPopup._oBMPForm)
                Dim nCaption As Integer = oGraphics.MeasureString("Caption", g_oFont, nWidth, g_oStringFormat).Height
                Dim nLink As Integer = oGraphics.MeasureString("Calletro Hulûsi", New Font("Tahoma", 8, FontStyle.Bold Or FontStyle.Underline), nWidth, g_oStringFormat).Height
                Dim nBody As Integer = oGraphics.MeasureString("Body", g_oFont, nWidth, g_oStringFormat).Height
                Assert.Equal(23 + nBody + 7 + nLink, oPopup.GetImageHeight("Body£££", nWidth, 0))
                Assert.Equal(23 + nCaption + 7 + nBody + 7 + nLink, oPopup.GetImageHeight("Caption###Body£££", nWidth, 0))
                Assert.Equal(oPopup.Height - 1, oPopup.GetImageHeight(g_sMessage, nWidth, 0))
                Dim oLink As Point = Field(oPopup, "_oPointAHLocation")
                Dim oLinkSize As SizeF = Field(oPopup, "_sizAHSize")
                Assert.Equal(oPopup.Height - 1, CInt(oLink.Y + oLinkSize.Height))

                ' The last messages: each entry's body gives 17 + 23 px more, the last gives 33 back.
                g_bShowLastMessage = True
                g_sLastMessage(0) = "Body£££"
                g_sLastMessage(1) = "Caption###Body£££"
                Assert.Equal(23 + nBody + 40 + nCaption + 7 + nBody + 7 + nLink, oPopup.GetImageHeight(g_sLastMessage(0) & g_sLastMessage(1), nWidth, 0))

                ' A blank entry 1 is left out of the join, so entries 0 and 2 are measured and drawn.
                g_sLastMessage(1) = Nothing
                g_sLastMessage(2) = "Caption###Body£££"
                oPopup.SetGraphAndText()
                oLink = Field(oPopup, "_oPointAHLocation")
                oLinkSize = Field(oPopup, "_sizAHSize")
                Assert.Equal(oPopup.Height - 1, CInt(oLink.Y + oLinkSize.Height))

                ' Whitespace after the end marker is trimmed off with it.
                g_bShowLastMessage = False
                g_sMessage = "Body£££" & Space(4)
                oPopup.SetGraphAndText()
                Assert.Equal(oPopup.Height - 1, oPopup.GetImageHeight("Body£££", oPopup.Width - 1, 0))
            End Sub)
    End Sub
End Class
