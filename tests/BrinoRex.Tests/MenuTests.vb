Imports System.Reflection

''' <summary>
''' The tray menu's jobs whose paths reach no dialog, and the choices kept over a restart.
''' </summary>
Public Class MenuTests

    <Fact>
    Public Sub ChoosingFromTheListShowsThatMessage()
        Run(Sub()
                Dim oMain As frmAH = Start()
                ' Reads message 1 so that a position exists; nothing has been chosen from the list
                ' yet, so no popup is up.
                oMain.GetMessage(0)
                Assert.False(Popup().Visible)
                ' Index 41 sets the Y position to 41, and the message after it, 42, is read and
                ' shown.
                oMain.mnuOrder.SelectedIndex = 41
                ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, so the
                ' protected raiser is invoked by reflection on the hosted ComboBox to reach the
                ' handler that Load attached.
                GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oMain.mnuOrder.ComboBox, New Object() {EventArgs.Empty})
                Assert.True(Popup().Visible)
                Assert.StartsWith("42 - ", g_sMessage)
            End Sub)
    End Sub

    <Fact>
    Public Sub ListsLeftDroppedDownCloseWithTheirMenu()
        Run(Sub()
                Dim oMain As frmAH = Start()
                ' The menu must be open for its list to drop down.
                oMain.cmsAH.Show(New Point(600, 100))
                oMain.mnuOrder.DroppedDown = True
                Assert.True(oMain.mnuOrder.DroppedDown)
                ' The Keyboard reason stands for Escape; the Closed handler must then close the
                ' dropped list.
                oMain.cmsAH.Close(ToolStripDropDownCloseReason.Keyboard)
                Assert.False(oMain.mnuOrder.DroppedDown)

                oMain.cmsAH.Show(New Point(600, 100))
                ' mnuShine sits in the opacity submenu, so closing only that submenu tests the
                ' DropDownClosed path.
                oMain.mnuOpacity.ShowDropDown()
                oMain.mnuShine.DroppedDown = True
                Assert.True(oMain.mnuShine.DroppedDown)
                oMain.mnuOpacity.DropDown.Close(ToolStripDropDownCloseReason.Keyboard)
                Assert.False(oMain.mnuShine.DroppedDown)
                oMain.cmsAH.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub TypeRefillsTheListAndReadingGoesOnAtItsPosition()
        Run(Sub()
                Dim oMain As frmAH = Start()
                oMain.GetMessage(0)
                ' Choosing type D refills the list with the D messages, 1999 of them.
                oMain.mnuTypeD.PerformClick()
                Assert.Equal(1999, oMain.mnuOrder.Items.Count)
                oMain.GetMessage(0)
                ' Reading D does not continue from the Y position that was just advanced.
                Assert.Contains("Örnek 6238:", g_sMessage)
                oMain.mnuTypeY.PerformClick()
                Assert.Equal(6237, oMain.mnuOrder.Items.Count)
                oMain.GetMessage(0)
                ' Back on Y, reading resumes after message 1 read earlier, so message 2 follows.
                Assert.StartsWith("2 - ", g_sMessage)
            End Sub)
    End Sub

    <Fact>
    Public Sub ThePictureFadesInBesideThePopup()
        Run(Sub()
                Dim oMain As frmAH = Start()
                oMain.mnuShowPicture.PerformClick()
                oMain.GetMessage(0)
                oMain.ShowOpenPictureAndText()
                Assert.True(oMain.Visible)
                Assert.True(oMain.Opacity > 0)
                ' The picture's right edge sits on the working area's right edge.
                Assert.Equal(Screen.PrimaryScreen.WorkingArea.Width, oMain.Right)
                ' The popup's right edge lies 43 pixels past the picture's left edge, so the two
                ' overlap.
                Assert.Equal(Screen.PrimaryScreen.WorkingArea.Width - oMain.Width + 43, Popup().Right)
            End Sub)
    End Sub

    <Fact>
    Public Sub LastMessagesShowsTheLastThreeUntilClosed()
        Run(Sub()
                Dim oMain As frmAH = Start()
                ' No message has been read, so the history is empty and the item does nothing.
                oMain.mnuLastMessage.PerformClick()
                Assert.False(Popup().Visible)
                oMain.GetMessage(0)
                oMain.GetMessage(0)
                ' Two messages are now in the history.
                oMain.mnuLastMessage.PerformClick()
                Assert.True(Popup().Visible)
                ' Both the timed messages and the popup's countdown are held while the history is
                ' shown.
                Assert.False(oMain.tmrOpenMessage.Enabled)
                Assert.False(Popup().tmrReadShow.Enabled)
                Dim oShown As frmPrisavik = Popup()
                ' A colour change redraws all of them, so the link stays at the bottom.
                Dim oLink As Point = Field(oShown, "_oPointAHLocation")
                oShown.ChangeFonColor()
                Assert.Equal(oLink, Field(oShown, "_oPointAHLocation"))
                ' Press moves to the close button and holds the mouse down; MouseUp completes the
                ' click.
                Press(oShown, "Close")
                Mouse(oShown, "MouseUp", Point.Empty)
                ' Closing clears the history flag and starts the timed messages again.
                Assert.False(g_bShowLastMessage)
                Assert.True(oMain.tmrOpenMessage.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub StopHoldsTheTimedMessagesAndShowsTheLock()
        Run(Sub()
                Dim oMain As frmAH = Start()
                ' The first click sets stop and the second clears it.
                oMain.mnuStop.PerformClick()
                Assert.False(oMain.tmrOpenMessage.Enabled)
                Assert.Same(g_oIcoLock, oMain.niAH.Icon)
                oMain.mnuStop.PerformClick()
                Assert.True(oMain.tmrOpenMessage.Enabled)
                Assert.Same(g_oIcoAH, oMain.niAH.Icon)
            End Sub)
    End Sub

    <Fact>
    Public Sub StartWithWindowsWritesAndRemovesTheRunValue()
        Run(Sub()
                Dim oMain As frmAH = Start()
                Dim oRegEdit As New clsRegEdit
                oMain.mnuStartUp.PerformClick()
                Assert.Equal(Application.ExecutablePath, oRegEdit.GetRegKeyValue("Microsoft\Windows\CurrentVersion\Run", "Prisavik", True))
                oMain.mnuStartUp.PerformClick()
                ' Once the value is deleted, reading it back gives an empty string.
                Assert.Equal("", oRegEdit.GetRegKeyValue("Microsoft\Windows\CurrentVersion\Run", "Prisavik", True))
            End Sub)
    End Sub

    <Fact>
    Public Sub ChoicesHoldAfterARestart()
        Run(Sub()
                Dim oMain As frmAH = Start()
                ' Every choice is set through its menu, so each handler's SetParam is what gets
                ' tested.
                oMain.mnuTypeD.PerformClick()
                oMain.mnuRandom.PerformClick()
                oMain.mnuShowPicture.PerformClick()
                oMain.mnuSystemBaloon.PerformClick()
                oMain.mnuStop.PerformClick()
                oMain.mnuShine.SelectedIndex = 6
                oMain.mnuStartUp.PerformClick()
                Dim oRegEdit As New clsRegEdit
                ' Colour and font menus open dialogs, so their values are written to the registry
                ' directly.
                oRegEdit.WriteRegKeyAndValue("Prisavik", "Param", "", "", "Red", "200")
                oRegEdit.WriteRegKeyAndValue("Prisavik", "Param", "", "", "FontColor", Color.Red.ToArgb)
                oRegEdit.WriteRegKeyAndValue("Prisavik", "Param", "", "", "Font", "Tahoma, 12pt")
                oMain.mnuExit.PerformClick()
                ' The globals are reset to their defaults, so the asserts pass only if Load reads
                ' the saved values back.
                g_sMessageType = "Y"
                g_sOrderType = ""
                g_bShowPicture = False
                g_bShowSystemBaloon = False
                g_bStop = False
                g_nShine = 10

                oMain = Start()
                Assert.Equal("D", g_sMessageType)
                Assert.True(oMain.mnuTypeD.Checked)
                ' Type D is restored, so the list is filled with the D messages.
                Assert.Equal(1999, oMain.mnuOrder.Items.Count)
                Assert.Equal("K", g_sOrderType)
                Assert.True(oMain.mnuRandom.Checked)
                Assert.True(g_bShowPicture And oMain.mnuShowPicture.Checked)
                Assert.True(g_bShowSystemBaloon And oMain.mnuSystemBaloon.Checked)
                Assert.True(g_bStop And oMain.mnuStop.Checked)
                ' Stop is restored, so SetStop leaves the timer stopped.
                Assert.False(oMain.tmrOpenMessage.Enabled)
                ' Index 6 was saved as a shine of 7.
                Assert.Equal(7, g_nShine)
                Assert.True(oMain.mnuStartUp.Checked)
                Assert.Equal(200, g_nRed)
                Assert.Equal(Color.Red.ToArgb, g_oFontColor.ToArgb)
                Assert.True(g_bFontColorSelected)
                ' "Tahoma, 12pt" comes back as a font of size 12.
                Assert.Equal(12.0F, g_oFont.Size)
                ' The Run value lies outside the key that Fresh deletes, so it is removed here.
                oMain.mnuStartUp.PerformClick()
            End Sub)
    End Sub
End Class
