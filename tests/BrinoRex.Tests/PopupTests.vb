''' <summary>
''' The jobs of the program's start and its message popup.
''' </summary>
Public Class PopupTests

    <Fact>
    Public Sub StartFillsTheTrayMenuAndExitEndsIt()
        Run(Sub()
                Dim oMain As frmAH = Start()
                ' The Y list holds one item per Y message.
                Assert.Equal(6237, oMain.mnuOrder.Items.Count)
                Assert.True(oMain.niAH.Visible)
                Assert.Same(g_oIcoAH, oMain.niAH.Icon)
                Assert.Same(oMain.cmsAH, oMain.niAH.ContextMenuStrip)
                Assert.True(oMain.tmrOpenMessage.Enabled)
                ' The timer runs from start with a 30-second interval.
                Assert.Equal(30000, oMain.tmrOpenMessage.Interval)
                oMain.mnuExit.PerformClick()
                Assert.True(oMain.IsDisposed)
            End Sub)
    End Sub

    <Fact>
    Public Sub TimedMessageShowsTheNextCountsDownAndIsSaved()
        Run(Sub()
                Dim oMain As frmAH = Start()
                ' An interval of 1 ms lets the first tick come at once while WaitFor pumps
                ' messages.
                oMain.tmrOpenMessage.Interval = 1
                Assert.True(WaitFor(Function() Popup().Visible))
                Assert.StartsWith("1 - ", g_sMessage)
                Assert.EndsWith("£££", g_sMessage)
                ' The popup sits at the bottom of the working area, one pixel in from its right
                ' edge.
                Assert.Equal(Screen.PrimaryScreen.WorkingArea.Width - 1, Popup().Right)
                Assert.Equal(Screen.PrimaryScreen.WorkingArea.Height, Popup().Bottom)
                ' The client area takes the size of the popup's bitmap.
                Assert.Equal(Popup()._oBMPForm.Size, Popup().ClientSize)
                ' Reading marks the message as seen in the database, saves position 1 in the
                ' registry, and selects list index 0.
                Assert.Equal(1L, Scalar("select MessageVisible from tbl_Message where MessageID = 1"))
                Assert.Equal("1", Param("MessageIDY"))
                Assert.Equal(0, oMain.mnuOrder.SelectedIndex)

                Dim oShown As frmPrisavik = Popup()
                ' The 30-second interval returns, so no tick comes before the popup's countdown
                ' closes it.
                oMain.tmrOpenMessage.Interval = 30000
                oShown.tmrReadShow.Interval = 1
                Assert.True(WaitFor(Function() oShown.IsDisposed))
                ' The popup's closing started the main timer again.
                Assert.True(oMain.tmrOpenMessage.Enabled)
                oMain.tmrOpenMessage.Interval = 1
                ' With the interval back at 1 ms, the next tick shows message 2.
                Assert.True(WaitFor(Function() g_sMessage.StartsWith("2 - ")))
            End Sub)
    End Sub

    <Fact>
    Public Sub ReadingGoesOnAfterARestart()
        Run(Sub()
                Start().GetMessage(0)
                Global.BrinoRex.My.MyProject.Forms.frmAH.GetMessage(0)
                Global.BrinoRex.My.MyProject.Forms.frmAH.mnuExit.PerformClick()
                ' The global is cleared, so only the position saved in the registry can yield
                ' message 3.
                g_nMessageIDY = 0
                Start().GetMessage(0)
                Assert.StartsWith("3 - ", g_sMessage)
            End Sub)
    End Sub

    <Fact>
    Public Sub PreviousAndNextStepThroughTheMessages()
        Run(Sub()
                Dim oMain As frmAH = Start()
                ' From position 99, the next read is message 100.
                g_nMessageIDY = 99
                oMain.GetMessage(0)
                oMain.ShowOpenPictureAndText()
                Dim oShown As frmPrisavik = Popup()
                ' Before closes this popup and opens a new one with the previous message, 99.
                Press(oShown, "Before")
                Mouse(oShown, "MouseUp", Point.Empty)
                Assert.True(oShown.IsDisposed)
                Assert.True(Popup().Visible)
                Assert.StartsWith("99 - ", g_sMessage)
                ' Next goes forward to 100; list index 99 belongs to message 100, since the index
                ' is the ID minus one.
                Press(Popup(), "Next")
                Mouse(Popup(), "MouseUp", Point.Empty)
                Assert.StartsWith("100 - ", g_sMessage)
                Assert.Equal(99, oMain.mnuOrder.SelectedIndex)
                ' The popup's closing started the timer; its tick leaves the open popup alone.
                oMain.tmrOpenMessage.Interval = 1
                ' The tick stops the timer and leaves the open popup's message unchanged.
                Assert.True(WaitFor(Function() Not oMain.tmrOpenMessage.Enabled))
                Assert.StartsWith("100 - ", g_sMessage)
            End Sub)
    End Sub

    <Fact>
    Public Sub CloseShutsThePopupAndTheTimedMessagesGoOn()
        Run(Sub()
                Dim oMain As frmAH = Start()
                ' With the picture on, closing the popup must also hide the faded main form.
                g_bShowPicture = True
                oMain.GetMessage(0)
                oMain.ShowOpenPictureAndText()
                ' The timer is stopped here so that only the close can have started it again.
                oMain.tmrOpenMessage.Stop()
                Dim oShown As frmPrisavik = Popup()
                Press(oShown, "Close")
                Mouse(oShown, "MouseUp", Point.Empty)
                Assert.True(oShown.IsDisposed)
                Assert.False(oMain.Visible)
                Assert.True(oMain.tmrOpenMessage.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub StopKeepsThePopupPastItsCountdown()
        Run(Sub()
                Dim oMain As frmAH = Start()
                oMain.GetMessage(0)
                oMain.ShowOpenPictureAndText()
                Popup().tmrReadShow.Interval = 1
                Press(Popup(), "Stop")
                ' The Stop button halts the popup's countdown.
                Assert.False(Popup().tmrReadShow.Enabled)
                ' The condition is never true, so this waits the full ten seconds, long enough for
                ' a 1 ms countdown to fire if it were running.
                WaitFor(Function() False)
                Assert.True(Popup().Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub ThePopupIsDraggedOffItsButtons()
        Run(Sub()
                Start().GetMessage(0)
                Global.BrinoRex.My.MyProject.Forms.frmAH.ShowOpenPictureAndText()
                Dim oStart As Point = Popup().Location
                ' The grip is near the right edge at mid-height, away from the buttons.
                Dim oGrip As New Point(Popup().Width - 10, Popup().Height \ 2)
                Mouse(Popup(), "MouseMove", oGrip)
                Mouse(Popup(), "MouseDown", oGrip)
                Mouse(Popup(), "MouseMove", New Point(oGrip.X - 30, oGrip.Y - 20))
                Assert.Equal(New Point(oStart.X - 30, oStart.Y - 19), Popup().Location)
            End Sub)
    End Sub

    <Fact>
    Public Sub TheLinkGoesToTheDesktopsBrowser()
        Dim sDone As String = IO.Path.GetTempFileName()
        Dim sBrowser As String = sDone & ".sh"
        IO.File.WriteAllText(sBrowser, "echo ""$1"" > " & sDone & vbLf)
        ' BROWSER is set to a script that writes its first argument to sDone, so the address the
        ' link opens can be read back.
        Environment.SetEnvironmentVariable("BROWSER", "sh " & sBrowser)
        Run(Sub()
                Start().GetMessage(0)
                Global.BrinoRex.My.MyProject.Forms.frmAH.ShowOpenPictureAndText()
                Dim oLink As Point = Field(Popup(), "_oPointAHLocation")
                ' The pointer moves inside the link area, and MouseUp opens it.
                Mouse(Popup(), "MouseMove", New Point(oLink.X + 5, oLink.Y + 5))
                Mouse(Popup(), "MouseUp", New Point(oLink.X + 5, oLink.Y + 5))
                ' The address is opened by another process, so the test waits until the file has
                ' content.
                Assert.True(WaitFor(Function() IO.File.ReadAllText(sDone).Trim <> ""))
            End Sub)
        Assert.Equal("http://ahmedhulusi.org/", IO.File.ReadAllText(sDone).Trim)
    End Sub

    <Fact>
    Public Sub HoveringMakesThePopupOpaque()
        Run(Sub()
                Dim oMain As frmAH = Start()
                ' A shine of 7 means a resting opacity of 0.7.
                g_nShine = 7
                g_bShowPicture = True
                oMain.GetMessage(0)
                oMain.ShowOpenPictureAndText()
                ' Hovering makes both the popup and the picture fully opaque; leaving returns both
                ' to the shine level.
                Mouse(Popup(), "MouseEnter", Point.Empty)
                Assert.Equal(1.0, Popup().Opacity)
                Assert.Equal(1.0, oMain.Opacity)
                Mouse(Popup(), "MouseLeave", Point.Empty)
                Assert.Equal(0.7, Popup().Opacity, 2)
                Assert.Equal(0.7, oMain.Opacity, 2)
            End Sub)
    End Sub
End Class
