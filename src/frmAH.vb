''' <summary>
''' Runs the tray icon, whose menu sets which messages appear and how, and a timer that pops up the
''' next message at intervals. On load each choice is read from its own registry subkey under Param,
''' with a default where none is saved. The pictures are tinted, the lists and checks are filled,
''' and SetStop then starts or holds the timer. The timer tick, a choice from the list and the
''' last-messages item all go through GetMessage and then ShowOpenPictureAndText, which hand the
''' message to the popup through the g_ globals. Each menu handler sets its global first, saves it
''' with SetParam, and then updates the checks or the open popup.
''' </summary>
Public Class frmAH

  Private _oReadData As New clsReadData
  Private _oRegEdit As New clsRegEdit
  Private _oFadeShine As New clsFadeShineForm

  Private Sub frmAH_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    Dim nShine As Integer
    ' The assembly and namespace must be set before LoadPictures, because every resource name is
    ' built from the namespace, a ".", and the file name.
    g_Executing_Assembly = System.Reflection.Assembly.GetExecutingAssembly()
    g_sNameSpace = Me.GetType().Namespace
    ' The reading position where GetData saved it and the menu's choices, with working defaults
    ' where nothing is saved.
    g_nMessageIDD = Val(GetParam("MessageIDD", "0"))
    g_nMessageIDY = Val(GetParam("MessageIDY", "0"))
    g_sMessageType = GetParam("MessageType", "Y")
    g_sOrderType = GetParam("OrderType", "")
    ' GetParam returns text, so a saved "True" or "False" (as SetParam wrote it from a Boolean) is
    ' converted to Boolean on assignment.
    g_bShowPicture = GetParam("ShowPicture", "False")
    g_bShowSystemBaloon = GetParam("ShowSystemBaloon", "False")
    g_bStop = GetParam("Stop", "False")
    ' Shine is a fade level from 1 to 10; the default of 10 selects the last list item, "%100".
    g_nShine = GetParam("Shine", "10")
    g_nRed = GetParam("Red", "0")
    g_nGreen = GetParam("Green", "0")
    g_nBlue = GetParam("Blue", "0")
    ' The colour is stored as the Int32 from ToArgb, written as text, so the default is white's
    ' ARGB number and FromArgb turns the text back into a colour.
    g_oFontColor = Color.FromArgb(GetParam("FontColor", Color.White.ToArgb))
    ' The key is read a second time with an empty default, so the flag is True only when a colour
    ' was saved, not when white is used by default.
    g_bFontColorSelected = (GetParam("FontColor", "") <> "")
    If GetParam("Font", "") <> "" Then
      ' This is the invariant text that mnuFont_Click writes; for example, "Tahoma, 12pt" becomes
      ' a 12-point Tahoma font.
      g_oFont = New FontConverter().ConvertFromInvariantString(GetParam("Font", ""))
    End If

    ' Must follow the colour reads, because the bitmaps are tinted with g_nRed, g_nGreen, g_nBlue
    ' and g_oFontColor.
    LoadPictures()
    _oReadData.FillMenuCombo()
    ' Adds ten items, where value n is shown as n*10 percent (value 7 shows as "%70");
    ' SetMenuChecks selects index g_nShine - 1, so a shine of 7 is index 6.
    For nShine = 1 To 10
      mnuShine.Items.Add(New ItemData(nShine, "%" & nShine * 10))
    Next
    SetMenuChecks()
    mnuShowPicture.Checked = g_bShowPicture
    mnuSystemBaloon.Checked = g_bShowSystemBaloon
    mnuStop.Checked = g_bStop
    ' The start-with-system choice is not kept under Param; it is checked whenever the Run key
    ' holds a value under this name.
    mnuStartUp.Checked = (_oRegEdit.GetRegKeyValue("Microsoft\Windows\CurrentVersion\Run", "Prisavik", True) <> "")
    ' SelectionChangeCommitted is raised only by a user's choice, not when code sets
    ' SelectedIndex, so GetData moving the list's selection does not open a message.
    AddHandler mnuOrder.ComboBox.SelectionChangeCommitted, AddressOf mnuOrder_SelectionChangeCommitted
    niAH.Visible = True
    ' Runs after the checks are set, so the timer and the icon match the stop state just loaded.
    SetStop()

    Dim oCheckVers As New clsGetXmlCheckVers
    oCheckVers.GetXMLCheckVers()
  End Sub

  Private Function GetParam(ByVal sName As String, ByVal sDefault As String) As String
    ' Each parameter lives in its own subkey, Param\name, under a value of the same name.
    GetParam = _oRegEdit.GetRegKeyValue("Param\" & sName, sName)
    ' An empty saved value counts as missing; for the in-turn order, which is saved as "", the
    ' default is "" as well.
    If GetParam = "" Then GetParam = sDefault
  End Function

  Private Sub SetParam(ByVal sName As String, ByVal sValue As String)
    _oRegEdit.WriteRegKeyAndValue("Prisavik", "Param", "", "", sName, sValue)
  End Sub

  Private Sub tmrOpenMessage_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrOpenMessage.Tick
    ' The popup starts the timer again when it closes, so a popup still open (after previous or
    ' next) is left to its reader.
    tmrOpenMessage.Stop()
    If Not g_bStop And Not frmPrisavik.Visible Then
      ' An argument of 0 reads the next message in the chosen order; from a fresh start,
      ' successive reads give message 1 and then message 2.
      GetMessage(0)
      ShowOpenPictureAndText()
    End If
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
    ' The icons are taken straight from the resources and are not tinted.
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
    ' The end marker is added after GetData, so every message shown or kept in the history carries
    ' it.
    g_sMessage = _oReadData.GetData(nBeforeNext) & "£££"
    ' Each entry moves up one index and the entry at UBound is dropped; with slots 0 to 3, the
    ' message in slot 3 is lost and slot 0 receives the new one.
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
      ' The right and bottom edges meet those of the working area, so the picture sits in the
      ' corner above the taskbar.
      Me.Left = Screen.PrimaryScreen.WorkingArea.Width - Me.Width
      Me.Top = Screen.PrimaryScreen.WorkingArea.Height - Me.Height
      ' g_nShine (1 to 10) is passed as the fade level; a shine of 7 leaves the picture at an
      ' opacity of 0.7.
      _oFadeShine.ShineForm(Me, g_nShine)
    End If
    If g_bShowSystemBaloon Then
      ' The balloon stays for 10000 ms; each "###" becomes a line break and the end marker is
      ' removed.
      niAH.ShowBalloonTip(10000, "Prisavik", g_sMessage.Replace("###", vbNewLine).Replace("£££", ""), ToolTipIcon.None)
    End If
    ' The default instance is used; after a Close, My.Forms makes a new one, whose Load lays out
    ' the current g_sMessage.
    frmPrisavik.Show()
  End Sub

  Private Sub SetMenuChecks()
    ' Any type other than "D" counts as Y, so exactly one of the two items is checked.
    mnuTypeY.Checked = (g_sMessageType <> "D")
    mnuTypeD.Checked = (g_sMessageType = "D")
    ' Likewise, only "K" means random order; "" or any other value means in turn.
    mnuInTurn.Checked = (g_sOrderType <> "K")
    mnuRandom.Checked = (g_sOrderType = "K")
    ' At load, setting the index raises mnuShine_SelectedIndexChanged, which saves the same value
    ' back.
    mnuShine.SelectedIndex = g_nShine - 1
  End Sub

  Private Sub SetStop()
    ' The lock icon shows that timed messages are held; a popup that is already open stays open.
    If g_bStop Then
      tmrOpenMessage.Stop()
      niAH.Icon = g_oIcoLock
    Else
      tmrOpenMessage.Start()
      niAH.Icon = g_oIcoAH
    End If
  End Sub

  ''' <summary>
  ''' A message chosen from the list is shown at once. The position is set to the ID before it, the
  ''' inverse of the SelectedIndex that GetData sets, and GetData(2) reads the one after.
  ''' </summary>
  Private Sub mnuOrder_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)
    If g_sMessageType = "D" Then
      ' For example, choosing Y index 41 sets the position to 41, so the message shown is 42.
      g_nMessageIDD = 6237 + mnuOrder.SelectedIndex
    Else
      g_nMessageIDY = mnuOrder.SelectedIndex
    End If
    ' Any open popup is closed first, so the instance shown next is new and laid out for the
    ' chosen message.
    frmPrisavik.Close()
    ' Stopped so that no timed message replaces the chosen one while it is shown.
    tmrOpenMessage.Stop()
    GetMessage(2)
    ShowOpenPictureAndText()
  End Sub

  Private Sub mnuType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTypeY.Click, mnuTypeD.Click
    g_sMessageType = IIf(sender Is mnuTypeD, "D", "Y")
    SetParam("MessageType", g_sMessageType)
    SetMenuChecks()
    ' The list is refilled for the new type; the Y and D positions are kept apart, so reading
    ' either type resumes where it stopped.
    _oReadData.FillMenuCombo()
  End Sub

  Private Sub mnuOrderType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInTurn.Click, mnuRandom.Click
    g_sOrderType = IIf(sender Is mnuRandom, "K", "")
    SetParam("OrderType", g_sOrderType)
    SetMenuChecks()
  End Sub

  Private Sub mnuShowPicture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowPicture.Click
    ' The item's check has already flipped when Click arrives, so Checked holds the new choice.
    g_bShowPicture = mnuShowPicture.Checked
    SetParam("ShowPicture", g_bShowPicture)
  End Sub

  Private Sub mnuSystemBaloon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSystemBaloon.Click
    g_bShowSystemBaloon = mnuSystemBaloon.Checked
    SetParam("ShowSystemBaloon", g_bShowSystemBaloon)
  End Sub

  ''' <summary>
  ''' Shows the last three messages until the popup is closed, which goes back to timed messages.
  ''' </summary>
  Private Sub mnuLastMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLastMessage.Click
    ' Nothing is shown until at least one message has been read.
    If g_sLastMessage(0) Is Nothing Then Exit Sub
    frmPrisavik.Close()
    tmrOpenMessage.Stop()
    ' The popup reads this flag to show the history instead of the current message.
    g_bShowLastMessage = True
    ShowOpenPictureAndText()
  End Sub

  Private Sub mnuBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBackColor.Click
    Using oColorDialog As New ColorDialog
      oColorDialog.Color = Color.FromArgb(g_nRed, g_nGreen, g_nBlue)
      If oColorDialog.ShowDialog() = DialogResult.OK Then
        g_nRed = oColorDialog.Color.R
        g_nGreen = oColorDialog.Color.G
        g_nBlue = oColorDialog.Color.B
        ' Each channel (0 to 255) is saved as its own parameter; the bitmaps are tinted with them
        ' when LoadPictures next runs.
        SetParam("Red", g_nRed)
        SetParam("Green", g_nGreen)
        SetParam("Blue", g_nBlue)
        RepaintPopup()
      End If
    End Using
  End Sub

  Private Sub mnuFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFont.Click
    Using oFontDialog As New FontDialog
      oFontDialog.Font = g_oFont
      If oFontDialog.ShowDialog() = DialogResult.OK Then
        g_oFont = oFontDialog.Font
        ' Saved in the invariant form that Load passes back to ConvertFromInvariantString.
        SetParam("Font", New FontConverter().ConvertToInvariantString(g_oFont))
        ' A popup that is not visible gets the new font when it is next laid out.
        If frmPrisavik.Visible Then frmPrisavik.ChangeFontType()
      End If
    End Using
  End Sub

  Private Sub mnuFontColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFontColor.Click
    Using oColorDialog As New ColorDialog
      oColorDialog.Color = g_oFontColor
      If oColorDialog.ShowDialog() = DialogResult.OK Then
        g_oFontColor = oColorDialog.Color
        ' Marks the colour as chosen, as Load does when a FontColor value exists.
        g_bFontColorSelected = True
        SetParam("FontColor", g_oFontColor.ToArgb)
        RepaintPopup()
      End If
    End Using
  End Sub

  Private Sub RepaintPopup()
    ' Only a visible popup is redrawn; a hidden one takes the globals when it is next shown.
    If frmPrisavik.Visible Then
      frmPrisavik.ChangeFonColor()
      frmPrisavik.Refresh()
    End If
  End Sub

  Private Sub mnuShine_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShine.SelectedIndexChanged
    ' This is the item's value from 1 to 10, not its index; index 6 gives 7.
    g_nShine = CType(mnuShine.SelectedItem, ItemData).Value
    SetParam("Shine", g_nShine)
  End Sub

  ''' <summary>
  ''' A list left dropped down (by Escape) closes with its menu.
  ''' </summary>
  Private Sub cmsAH_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmsAH.Closed, mnuOpacity.DropDownClosed
    ' Both lists are closed on either event, so a list dropped down in the main menu or in the
    ' opacity submenu is closed.
    mnuOrder.DroppedDown = False
    mnuShine.DroppedDown = False
  End Sub

  Private Sub mnuStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStop.Click
    ' The check has already flipped, so this is the new stop state, and SetStop applies it at
    ' once.
    g_bStop = mnuStop.Checked
    SetParam("Stop", g_bStop)
    SetStop()
  End Sub

  Private Sub mnuStartUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStartUp.Click
    If mnuStartUp.Checked Then
      ' The value is the running executable's path; unchecking deletes only that value.
      _oRegEdit.WriteRegKeyAndValue("Microsoft", "Windows", "CurrentVersion", "Run", "Prisavik", Application.ExecutablePath, True)
    Else
      _oRegEdit.DeleteRegSubKey("Microsoft\Windows\CurrentVersion\Run", "Prisavik")
    End If
  End Sub

  Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
    ' The tray icon is hidden before the main form closes, and closing the form disposes it.
    niAH.Visible = False
    Me.Close()
  End Sub
End Class
