Public Class frmAH

  Private _oReadData As New clsReadData
  Private _oRegEdit As New clsRegEdit
  Private _oFadeShine As New clsFadeShineForm

  Private Sub frmAH_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    g_Executing_Assembly = System.Reflection.Assembly.GetExecutingAssembly()
    g_sNameSpace = Me.GetType().Namespace
    ' The reading position where GetData saved it, and working defaults where nothing is saved.
    g_nMessageIDD = Val(_oRegEdit.GetRegKeyValue("Param\MessageIDD", "MessageIDD"))
    g_nMessageIDY = Val(_oRegEdit.GetRegKeyValue("Param\MessageIDY", "MessageIDY"))
    g_sMessageType = "Y"
    g_nShine = 10
    g_oFontColor = Color.White

    LoadPictures()
    _oReadData.FillMenuCombo()
    niAH.Icon = g_oIcoAH
    niAH.Visible = True
    tmrOpenMessage.Start()

    Dim oCheckVers As New clsGetXmlCheckVers
    oCheckVers.GetXMLCheckVers()
  End Sub

  Private Sub tmrOpenMessage_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrOpenMessage.Tick
    ' The popup starts the timer again when it closes.
    tmrOpenMessage.Stop()
    GetMessage(0)
    ShowOpenPictureAndText()
  End Sub

  ''' <summary>
  ''' Loads the bitmaps and icons afresh from the embedded resources, the bitmaps tinted to the
  ''' chosen colours.
  ''' </summary>
  Public Sub LoadPictures()
    g_oBitMapAH = LoadBitmap("AH.bmp")
    g_oBitMapClose = LoadBitmap("Close.bmp")
    g_oBitMapStop = LoadBitmap("Stop.bmp")
    g_oBitMapBefore = LoadBitmap("Before.bmp")
    g_oBitMapNext = LoadBitmap("Next.bmp")
    g_oIcoAH = New Icon(g_Executing_Assembly.GetManifestResourceStream(g_sNameSpace & ".AH.ico"))
    g_oIcoLock = New Icon(g_Executing_Assembly.GetManifestResourceStream(g_sNameSpace & ".Lock.ico"))
    Me.BackgroundImage = g_oBitMapAH
  End Sub

  Private Function LoadBitmap(ByVal sName As String) As Bitmap
    LoadBitmap = New Bitmap(g_Executing_Assembly.GetManifestResourceStream(g_sNameSpace & "." & sName))
    frmPrisavik.ChangeColor(LoadBitmap, g_nRed, g_nGreen, g_nBlue, g_oFontColor, True)
  End Function

  ''' <summary>
  ''' nBeforeNext as GetData takes it. The message gets the "£££" end that the popup's layout
  ''' expects and enters g_sLastMessage, newest first.
  ''' </summary>
  Public Sub GetMessage(ByVal nBeforeNext As Byte)
    Dim i As Integer
    g_sMessage = _oReadData.GetData(nBeforeNext) & "£££"
    For i = UBound(g_sLastMessage) To 1 Step -1
      g_sLastMessage(i) = g_sLastMessage(i - 1)
    Next
    g_sLastMessage(0) = g_sMessage
  End Sub

  ''' <summary>
  ''' Fades the picture in at the bottom right when it is chosen, shows the balloon when chosen,
  ''' then the popup, which lays itself out in its Load.
  ''' </summary>
  Public Sub ShowOpenPictureAndText()
    If g_bShowPicture Then
      Me.Left = Screen.PrimaryScreen.WorkingArea.Width - Me.Width
      Me.Top = Screen.PrimaryScreen.WorkingArea.Height - Me.Height
      _oFadeShine.ShineForm(Me, g_nShine)
    End If
    If g_bShowSystemBaloon Then
      niAH.ShowBalloonTip(10000, "Prisavik", g_sMessage.Replace("###", vbNewLine).Replace("£££", ""), ToolTipIcon.None)
    End If
    frmPrisavik.Show()
  End Sub

  Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
    niAH.Visible = False
    Me.Close()
  End Sub
End Class
