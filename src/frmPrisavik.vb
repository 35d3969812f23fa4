''' <summary>
''' A borderless popup that shows one message, or the joined last messages, on a rounded coloured
''' background with drawn close, stop, previous and next buttons and a link line at the bottom. Load
''' calls SetGraphAndText. That sub sizes the form through GetFitPictureAndText and GetImageHeight,
''' paints the background bitmap, draws the text with SetImageText, places the button strips and
''' starts tmrReadShow. MouseMove keeps at most one hover flag set. MouseDown, MouseUp and Paint all
''' act on that flag. Each tick of tmrReadShow advances the stop button's frame, and on the fourth
''' tick the form fades, closes and restarts frmAH.tmrOpenMessage.
''' </summary>
Public Class frmPrisavik

#Region " Vars "

  Protected _oScanBitmap As New clsScanBitmap
  Protected _oFadeShine As New clsFadeShineForm
  ''' <summary>
  ''' Background bitmap. It starts at 1x1 so GetFitPictureAndText and GetImageHeight can get a
  ''' Graphics from it before SetGraphAndText replaces it with the full-size bitmap.
  ''' </summary>
  Public _oBMPForm As New Bitmap(1, 1)
  ''' <summary>
  ''' Drawing surface on _oBMPForm, kept open so ChangeFonColor and SetImageText can draw on the
  ''' background later. SetGraphAndText disposes and recreates it whenever it rebuilds the bitmap.
  ''' </summary>
  Protected _oGraphForm As Graphics
  ''' <summary>
  ''' Rounded outline built by SetGraphAndText; ChangeFonColor refills it with the current colour.
  ''' </summary>
  Protected _oPathForm As System.Drawing.Drawing2D.GraphicsPath
  Protected _bPaintedForm As Boolean
  Protected _nImage As Integer
  Protected _bFormDragging As Boolean
  Protected _oPointClicked As Point
  ''' <summary>
  ''' Hover flags. MouseMove sets at most one of them and clears the rest, and MouseUp and the Draw
  ''' subs pick their branch from them.
  ''' </summary>
  Protected _bMouseOverClose As Boolean = False
  Protected _bMouseOverStop As Boolean = False
  ''' <summary>
  ''' Pressed flags set by MouseDown. MouseUp clears the close, previous and next flags. While
  ''' _bMouseDownStop is set, Paint draws frame 5 of the stop strip instead of the countdown frame.
  ''' </summary>
  Protected _bMouseDownClose As Boolean = False
  Protected _bMouseDownStop As Boolean = False
  Protected _bMouseOverBefore As Boolean = False
  Protected _bMouseOverNext As Boolean = False
  Protected _bMouseDownBefore As Boolean = False
  Protected _bMouseDownNext As Boolean = False
  Protected _bMouseOverAH As Boolean = False
  ''' <summary>
  ''' Button strips stay Nothing until their Set*Bitmap call, and each Draw sub returns early on
  ''' Nothing. In last-message mode SetGraphAndText sets only the close strip.
  ''' </summary>
  Protected _oBitmapCloseButton As Bitmap = Nothing
  Protected _oPointCloseButtonLocation As Point
  Protected _oSizeCloseButtonSize As Size
  ''' <summary>
  ''' The ClickEnabled flags are read only by MouseMove, where a False value keeps that button from
  ''' becoming hovered.
  ''' </summary>
  Protected _bCloseButtonClickEnabled As Boolean = True
  Protected _oBitmapStopButton As Bitmap = Nothing
  Protected _oPointStopButtonLocation As Point
  Protected _oSizeStopButtonSize As Size
  Protected _bStopButtonClickEnabled As Boolean = True
  Protected _oBitmapBeforeButton As Bitmap = Nothing
  Protected _oPointBeforeButtonLocation As Point
  Protected _oSizeBeforeButtonSize As Size
  Protected _bBeforeButtonClickEnabled As Boolean = True
  Protected _oBitmapNextButton As Bitmap = Nothing
  Protected _oPointNextButtonLocation As Point
  Protected _oSizeNextButtonSize As Size
  Protected _bNextButtonClickEnabled As Boolean = True
  ''' <summary>
  ''' Hit box of the link line. SetImageText sets it last, after GetFitPictureAndText and
  ''' GetImageHeight have overwritten _sizAHSize with their own measurements.
  ''' </summary>
  Protected _oPointAHLocation As Point
  Protected _sizAHSize As SizeF
  ''' <summary>
  ''' Text as joined by SetGraphAndText, kept so ChangeFonColor can redraw it without rebuilding it.
  ''' </summary>
  Protected _sMessage As String
  ''' <summary>
  ''' Countdown frame index, raised by tmrReadShow_Tick from 0 up to 4.
  ''' </summary>
  Private m_nPos As Integer = 0
  ''' <summary>
  ''' Extra frame offset for the stop strip. MouseMove resets it to 0 on every move and sets it to 6
  ''' only on the move that enters the stop button, so that repaint shows frame m_nPos + 6.
  ''' </summary>
  Private m_nPosAdd As Integer = 0

#End Region

  Public Sub New()
    InitializeComponent()
    ' MouseDown is attached here instead of through a Handles clause.
    AddHandler Me.MouseDown, AddressOf frmPrisavik_MouseDown
  End Sub

  Private Sub frmPrisavik_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    ' Runs however the form closes, including the paths that already started the timer before
    ' calling Close.
    frmAH.tmrOpenMessage.Start()
  End Sub

  Private Sub frmPrisavik_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    '''''''''''Form Sets''''''''''''
    SetForegroundTopMostWindow()
    ' Pictures are loaded before SetGraphAndText, which measures against frmAH's size and uses the
    ' g_oBitMap strips.
    frmAH.LoadPictures()
    SetGraphAndText()

  End Sub

  ''' <summary>
  ''' The background comes from BackgroundImage, so each paint only draws the four buttons over it.
  ''' </summary>
  Private Sub frmPrisavik_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
    e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
    e.Graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
    If Not _bMouseDownStop Then
      DrawTimerStopButton(e.Graphics, m_nPos + m_nPosAdd)
    Else
      DrawTimerStopButton(e.Graphics, 5)
    End If
    DrawCloseButton(e.Graphics)
    DrawBeforeButton(e.Graphics)
    DrawNextButton(e.Graphics)
  End Sub

  ''' <summary>
  ''' Builds a closed path from four quarter arcs, clockwise from the top-left corner, by moving one
  ''' square of side 2 × radius to each corner. Example: rect (1,1,332,49) with radius 11 puts the
  ''' top-right square at X = 333 − 22 = 311.
  ''' </summary>
  Private Function GetRoundedRectPath(ByVal oRect As Rectangle, ByVal nRadius As Integer) As System.Drawing.Drawing2D.GraphicsPath
    Dim nDiameter As Integer
    Dim oCornerRectangle As Rectangle
    Dim oGraphicsPath As Drawing2D.GraphicsPath

    nDiameter = 2 * nRadius
    oCornerRectangle = New Rectangle(oRect.Location, New Size(nDiameter, nDiameter))
    oGraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()

    oGraphicsPath.AddArc(oCornerRectangle, 180, 90)
    oCornerRectangle.X = oRect.Right - nDiameter
    oGraphicsPath.AddArc(oCornerRectangle, 270, 90)
    oCornerRectangle.Y = oRect.Bottom - nDiameter
    oGraphicsPath.AddArc(oCornerRectangle, 0, 90)
    oCornerRectangle.X = oRect.Left
    oGraphicsPath.AddArc(oCornerRectangle, 90, 90)
    oGraphicsPath.CloseFigure()

    Return oGraphicsPath

  End Function

  ''' <summary>
  ''' With no hover flag set, a release only ends dragging. Close, previous and next share one
  ''' sequence: clear the pressed flag, leave last-message mode and restart frmAH's timer, close
  ''' this form, then fade and hide frmAH if it is shown.
  ''' </summary>
  Protected Sub frmPrisavik_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
    If Not _bMouseOverClose And Not _bMouseOverStop And Not _bMouseOverBefore And Not _bMouseOverNext And Not _bMouseOverAH Then
      _bFormDragging = False
    Else
      If _bMouseOverClose Then
        _bMouseDownClose = False
        If g_bShowLastMessage Then
          g_bShowLastMessage = False
          frmAH.tmrOpenMessage.Start()
        End If
        ' Code after Close keeps running in this handler, so frmAH is still faded and hidden
        ' afterwards.
        Me.Close()
        If g_bShowPicture Or frmAH.Opacity > 0 Then
          _oFadeShine.FadeForm(frmAH, 0)
          frmAH.Hide()
        End If
      ElseIf _bMouseOverBefore Then
        _bMouseDownBefore = False
        If g_bShowLastMessage Then
          g_bShowLastMessage = False
          frmAH.tmrOpenMessage.Start()
        End If
        Me.Close()
        If g_bShowPicture Or frmAH.Opacity > 0 Then
          _oFadeShine.FadeForm(frmAH, 0)
          frmAH.Hide()
        End If
        ' Previous passes 1 and next passes 2 to frmAH.GetMessage, then frmAH shows the result.
        frmAH.GetMessage(1)
        frmAH.ShowOpenPictureAndText()
      ElseIf _bMouseOverNext Then
        _bMouseDownNext = False
        If g_bShowLastMessage Then
          g_bShowLastMessage = False
          frmAH.tmrOpenMessage.Start()
        End If
        Me.Close()
        If g_bShowPicture Or frmAH.Opacity > 0 Then
          _oFadeShine.FadeForm(frmAH, 0)
          frmAH.Hide()
        End If
        frmAH.GetMessage(2)
        frmAH.ShowOpenPictureAndText()
      ElseIf _bMouseOverAH Then
        ' Hands the address to the shell, which opens it with the default handler.
        System.Diagnostics.Process.Start("http://ahmedhulusi.org/")
      End If
    End If
  End Sub

  ''' <summary>
  ''' Hit tests run in the order close, previous, next, stop, link, and the first match wins. The
  ''' comparisons are strict, so a button's edge pixels count as outside. The form repaints only
  ''' when the hovered item changes.
  ''' </summary>
  Protected Sub frmPrisavik_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    Dim bRefresh As Boolean = False

    'Pozisyonu kapa düğmesine alarak kapa için fare üzerine geldiğini hatırla
    m_nPosAdd = 0
    ' Example: a close strip 48 px wide and 16 high gives 16x16 frames. On a 334-wide form it sits
    ' at (309,3), so X 310–324 and Y 4–18 count as over it.
    If e.X > _oPointCloseButtonLocation.X AndAlso _
      e.X < _oPointCloseButtonLocation.X + _oSizeCloseButtonSize.Width AndAlso _
      e.Y > _oPointCloseButtonLocation.Y AndAlso _
      e.Y < _oPointCloseButtonLocation.Y + _oSizeCloseButtonSize.Height AndAlso _
      _bCloseButtonClickEnabled Then
      'Fare kapa düğmesinin üzerine çıktıysa, aktarmak.
      If Not _bMouseOverClose Then
        _bMouseOverClose = True
        _bMouseOverStop = False
        _bMouseOverBefore = False
        _bMouseOverNext = False
        _bMouseOverAH = False
        bRefresh = True
        Me.Cursor = Cursors.Hand
      End If

    ElseIf e.X > _oPointBeforeButtonLocation.X AndAlso _
    e.X < _oPointBeforeButtonLocation.X + _oSizeBeforeButtonSize.Width AndAlso _
    e.Y > _oPointBeforeButtonLocation.Y AndAlso _
    e.Y < _oPointBeforeButtonLocation.Y + _oSizeBeforeButtonSize.Height AndAlso _
    _bBeforeButtonClickEnabled Then
      'Fare Önceki düğmesinin üzerine çıktıysa, aktarmak.
      If Not _bMouseOverBefore Then
        _bMouseOverClose = False
        _bMouseOverStop = False
        _bMouseOverBefore = True
        _bMouseOverNext = False
        _bMouseOverAH = False
        bRefresh = True
        Me.Cursor = Cursors.Hand
      End If


      'Fare sonraki düğmesi üzerinde
    ElseIf e.X > _oPointNextButtonLocation.X AndAlso _
    e.X < _oPointNextButtonLocation.X + _oSizeNextButtonSize.Width AndAlso _
    e.Y > _oPointNextButtonLocation.Y AndAlso _
    e.Y < _oPointNextButtonLocation.Y + _oSizeNextButtonSize.Height AndAlso _
    _bNextButtonClickEnabled Then
      'Fare sonraki düğmesinin üzerine çıktıysa, aktarmak.
      If Not _bMouseOverNext Then
        _bMouseOverClose = False
        _bMouseOverStop = False
        _bMouseOverBefore = False
        _bMouseOverNext = True
        _bMouseOverAH = False
        bRefresh = True
        Me.Cursor = Cursors.Hand
      End If

      'Mouse stop buton üzerinde
    ElseIf e.X > _oPointStopButtonLocation.X AndAlso _
    e.X < _oPointStopButtonLocation.X + _oSizeStopButtonSize.Width AndAlso _
    e.Y > _oPointStopButtonLocation.Y AndAlso _
    e.Y < _oPointStopButtonLocation.Y + _oSizeStopButtonSize.Height AndAlso _
    _bStopButtonClickEnabled Then
      'Fare durdurma düğmesinin üzerine çıktıysa, aktarmak.
      If Not _bMouseOverStop Then
        _bMouseOverStop = True
        _bMouseOverClose = False
        _bMouseOverBefore = False
        _bMouseOverNext = False
        _bMouseOverAH = False
        bRefresh = True
        Me.Cursor = Cursors.Hand
        ' Makes the next paint draw the stop strip's hover frame, six frames past the countdown
        ' frame.
        m_nPosAdd = 6
      End If
    ElseIf e.X > _oPointAHLocation.X AndAlso _
    e.X < _oPointAHLocation.X + _sizAHSize.Width AndAlso _
    e.Y > _oPointAHLocation.Y AndAlso _
    e.Y < _oPointAHLocation.Y + _sizAHSize.Height Then
      If Not _bMouseOverAH Then
        _bMouseOverAH = True
        _bMouseOverClose = False
        _bMouseOverStop = False
        _bMouseOverBefore = False
        _bMouseOverNext = False
        bRefresh = True
        Me.Cursor = Cursors.Hand
      End If
    Else
      'Fare düğmeleri üzerinde değildir kim yeniden çizmek eğer: fareyi kapa, 
      ' o zaman biz şık değil, hiçbir düğme üzerinde
      Me.Cursor = Cursors.Default
      ' New location is the mouse's screen point minus the grab offset, with one pixel taken off
      ' the Y offset. Example: grabbed at (50,20) with the mouse at screen (600,400) gives
      ' location (550,381).
      If _bFormDragging Then
        Dim ptStart As Point

        'Bunlar için düzeltme form sürükleyerek fare dolaşmak
        'yakalamak karıştırmak.
        ptStart = Me.PointToScreen(New Point(e.X, e.Y))
        ptStart.Offset(_oPointClicked.X * -1, _
        (_oPointClicked.Y - 1) * -1)
        Me.Location = ptStart
      End If

      ' Leaving every button clears all hover flags and repaints, so each button returns to its
      ' normal frame.
      If _bMouseOverClose OrElse _bMouseOverBefore OrElse _
      _bMouseOverNext OrElse _bMouseOverStop OrElse _bMouseOverAH Then
        bRefresh = True
        _bMouseOverAH = False
        _bMouseOverClose = False
        _bMouseOverBefore = False
        _bMouseOverNext = False
        _bMouseOverStop = False
      End If
    End If

    If bRefresh Then
      Me.Refresh()
    End If
  End Sub

  ''' <summary>
  ''' Pressing a button shows its pressed frame; pressing stop also stops the countdown, so the
  ''' popup stays until it is closed. Anywhere else but the link starts dragging the form.
  ''' </summary>
  Protected Sub frmPrisavik_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    If _bMouseOverClose Then
      _bMouseDownClose = True
    ElseIf _bMouseOverBefore Then
      _bMouseDownBefore = True
    ElseIf _bMouseOverNext Then
      _bMouseDownNext = True
    ElseIf _bMouseOverStop Then
      _bMouseDownStop = True
      tmrReadShow.Stop()
    Else
      If Not _bMouseOverAH Then
        _bFormDragging = True
        _oPointClicked = New Point(e.X, e.Y)
      End If
      ' A press outside the buttons changes no frame, so the Refresh below is skipped.
      Exit Sub
    End If
    Me.Refresh()
  End Sub

  ''' <summary>
  ''' Full opacity while the mouse is over the popup; frmAH is included only when the picture is
  ''' shown.
  ''' </summary>
  Private Sub frmPrisavik_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
    If g_bShowPicture Then
      frmAH.Opacity = 1
    End If

    Me.Opacity = 1
  End Sub

  Private Sub frmPrisavik_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave

    If g_bShowPicture Then
      frmAH.Opacity = g_nShine / 10
    End If

    ' Opacity returns to g_nShine tenths, so a g_nShine of 7 gives 0.7.
    Me.Opacity = g_nShine / 10
  End Sub

  ''' <summary>
  ''' The strip holds three frames side by side: 0 normal, 1 hovered, 2 hovered and pressed. The
  ''' source X is the frame number times the frame width, so a 16-px-wide pressed frame starts at X
  ''' 32. Pressed without hover draws the normal frame.
  ''' </summary>
  Protected Sub DrawCloseButton(ByVal oGraphic As Graphics)
    Dim oDestRect As Rectangle
    Dim oSrcRect As Rectangle
    Dim oSrcPoint As Point

    If _oBitmapCloseButton Is Nothing Then
      Exit Sub
    End If

    oDestRect = New Rectangle(_oPointCloseButtonLocation, _
    _oSizeCloseButtonSize)

    If _bMouseOverClose Then
      If _bMouseDownClose Then
        oSrcPoint = New Point(_oSizeCloseButtonSize.Width * 2, 0)
        oSrcRect = New Rectangle(oSrcPoint, _
        _oSizeCloseButtonSize)
      Else
        oSrcPoint = New Point(_oSizeCloseButtonSize.Width, 0)
        oSrcRect = New Rectangle(oSrcPoint, _
        _oSizeCloseButtonSize)
      End If
    Else
      oSrcPoint = New Point(0, 0)
      oSrcRect = New Rectangle(oSrcPoint, _
      _oSizeCloseButtonSize)
    End If

    oGraphic.DrawImage(_oBitmapCloseButton, oDestRect, _
    oSrcRect, GraphicsUnit.Pixel)
  End Sub

  ''' <summary>
  ''' Frames are square, so frame nPos starts at nPos × height. Example: nPos 2 on a 12-px-high
  ''' strip starts at X 24.
  ''' </summary>
  Protected Sub DrawTimerStopButton(ByVal grfx As Graphics, _
    ByVal nPos As Integer)
    Dim rectSource As Rectangle
    Dim rectDest As Rectangle
    Dim ptSource As Point

    If _oBitmapStopButton Is Nothing Then Return

    rectDest = New Rectangle(_oPointStopButtonLocation, _
    _oSizeStopButtonSize)

    ptSource = New Point(_oSizeStopButtonSize.Width * nPos, 0)
    rectSource = New Rectangle(ptSource, _oSizeStopButtonSize)

    grfx.DrawImage(_oBitmapStopButton, rectDest, _
    rectSource, GraphicsUnit.Pixel)
  End Sub

  ''' <summary>
  ''' Same three-frame choice as DrawCloseButton, driven by the previous-button flags.
  ''' </summary>
  Protected Sub DrawBeforeButton(ByVal oGraphic As Graphics)
    Dim oDestRect As Rectangle
    Dim oSrcRect As Rectangle
    Dim oSrcPoint As Point

    If _oBitmapBeforeButton Is Nothing Then
      Exit Sub
    End If

    oDestRect = New Rectangle(_oPointBeforeButtonLocation, _
    _oSizeBeforeButtonSize)

    If _bMouseOverBefore Then
      If _bMouseDownBefore Then
        oSrcPoint = New Point(_oSizeBeforeButtonSize.Width * 2, 0)
        oSrcRect = New Rectangle(oSrcPoint, _
        _oSizeBeforeButtonSize)
      Else
        oSrcPoint = New Point(_oSizeBeforeButtonSize.Width, 0)
        oSrcRect = New Rectangle(oSrcPoint, _
        _oSizeBeforeButtonSize)
      End If
    Else
      oSrcPoint = New Point(0, 0)
      oSrcRect = New Rectangle(oSrcPoint, _
      _oSizeBeforeButtonSize)
    End If

    oGraphic.DrawImage(_oBitmapBeforeButton, oDestRect, _
    oSrcRect, GraphicsUnit.Pixel)
  End Sub

  ''' <summary>
  ''' Same three-frame choice as DrawCloseButton, driven by the next-button flags.
  ''' </summary>
  Protected Sub DrawNextButton(ByVal oGraphic As Graphics)
    Dim oDestRect As Rectangle
    Dim oSrcRect As Rectangle
    Dim oSrcPoint As Point

    If _oBitmapNextButton Is Nothing Then
      Exit Sub
    End If

    oDestRect = New Rectangle(_oPointNextButtonLocation, _
    _oSizeNextButtonSize)

    If _bMouseOverNext Then
      If _bMouseDownNext Then
        oSrcPoint = New Point(_oSizeNextButtonSize.Width * 2, 0)
        oSrcRect = New Rectangle(oSrcPoint, _
        _oSizeNextButtonSize)
      Else
        oSrcPoint = New Point(_oSizeNextButtonSize.Width, 0)
        oSrcRect = New Rectangle(oSrcPoint, _
        _oSizeNextButtonSize)
      End If
    Else
      oSrcPoint = New Point(0, 0)
      oSrcRect = New Rectangle(oSrcPoint, _
      _oSizeNextButtonSize)
    End If

    oGraphic.DrawImage(_oBitmapNextButton, oDestRect, _
    oSrcRect, GraphicsUnit.Pixel)
  End Sub

  ''' <summary>
  ''' The Set*Bitmap subs take a button's strip with oTransparentColor made transparent. Close,
  ''' previous and next hold three frames side by side; stop holds square frames.
  ''' </summary>
  Public Sub SetCloseBitmap(ByVal oBitmap As Bitmap, ByVal oTransparentColor As Color, ByVal oLocation As Point)
    _oBitmapCloseButton = oBitmap
    ' MakeTransparent changes the passed bitmap itself, so the caller's strip is altered as well.
    _oBitmapCloseButton.MakeTransparent(oTransparentColor)
    _oPointCloseButtonLocation = oLocation
    ' Integer division gives the frame width, so a 50-px strip gives 16-px frames and the leftover
    ' pixels are never drawn.
    _oSizeCloseButtonSize = New Size(oBitmap.Width \ 3, oBitmap.Height)
  End Sub

  Public Sub SetStopBitmap(ByVal oBitmap As Bitmap, ByVal oTransparentColor As Color, ByVal oLocation As Point)
    _oBitmapStopButton = oBitmap
    _oBitmapStopButton.MakeTransparent(oTransparentColor)
    _oPointStopButtonLocation = oLocation
    ' Only the height is used, so the frame count follows from the strip's width.
    _oSizeStopButtonSize = New Size(oBitmap.Height, oBitmap.Height)
  End Sub

  Public Sub SetBeforeBitmap(ByVal oBitmap As Bitmap, ByVal oTransparentColor As Color, ByVal oLocation As Point)
    _oBitmapBeforeButton = oBitmap
    _oBitmapBeforeButton.MakeTransparent(oTransparentColor)
    _oPointBeforeButtonLocation = oLocation
    _oSizeBeforeButtonSize = New Size(oBitmap.Width \ 3, oBitmap.Height)
  End Sub

  Public Sub SetNextBitmap(ByVal oBitmap As Bitmap, ByVal oTransparentColor As Color, ByVal oLocation As Point)
    _oBitmapNextButton = oBitmap
    _oBitmapNextButton.MakeTransparent(oTransparentColor)
    _oPointNextButtonLocation = oLocation
    _oSizeNextButtonSize = New Size(oBitmap.Width \ 3, oBitmap.Height)
  End Sub

  ''' <summary>
  ''' The popup appears without taking focus from the active window.
  ''' </summary>
  Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
    Get
      Return True
    End Get
  End Property

  ''' <summary>
  ''' Layout starts at 333x50, and GetFitPictureAndText grows it to fit the text.
  ''' </summary>
  Public Sub SetGraphAndText()
    Dim nWidth As Integer = 333
    Dim nHeight As Integer = 50
    Dim nTextHeight As Integer
    Dim sMessage As String

    ' Last-message mode joins entries 0, 1 and 2 with blank lines between them and skips entry 1
    ' or 2 when blank; GetLastMessage follows the same skip for entry 1.
    If g_bShowLastMessage Then
      sMessage = g_sLastMessage(0)
      If g_sLastMessage(1) IsNot Nothing AndAlso g_sLastMessage(1).Trim.Length > 0 Then
        sMessage &= vbNewLine & vbNewLine & g_sLastMessage(1)
      End If
      If g_sLastMessage(2) IsNot Nothing Then
        If g_sLastMessage(2).Trim.Length > 0 Then
          sMessage &= vbNewLine & vbNewLine & g_sLastMessage(2)
        End If
      End If
    Else
      sMessage = g_sMessage
    End If
    _sMessage = sMessage
    ' nWidth and nHeight come back fitted and capped. The return value is the height before
    ' capping, used for the warning when it exceeds the working area height by more than 15.
    nTextHeight = GetFitPictureAndText(sMessage, nWidth, nHeight)
    If nTextHeight > Screen.PrimaryScreen.WorkingArea.Height + 15 Then
      MsgBox("Seçtiğiniz yazı boyutu ekran sınırlarını aşmaktadır.", MsgBoxStyle.Critical, "Yazı Boyutu")
    End If
    ' The form is one pixel larger than the layout so the outline, drawn from (1,1) with size
    ' nWidth−1 by nHeight−1, fits. Example: 333x50 gives a 334x51 form with the outline spanning
    ' 1–333 by 1–50.
    Me.Width = nWidth + 1
    Me.Height = nHeight + 1
    _oBMPForm.Dispose()
    _oBMPForm = New Bitmap(nWidth + 1, nHeight + 1)
    Dim oFormRect As Rectangle
    oFormRect = New Rectangle(1, 1, nWidth - 1, nHeight - 1)

    _oPathForm = GetRoundedRectPath(oFormRect, 11)

    ' The old Graphics drew on the bitmap disposed above, so it is replaced with one on the new
    ' bitmap.
    If _oGraphForm IsNot Nothing Then _oGraphForm.Dispose()
    _oGraphForm = Graphics.FromImage(_oBMPForm)
    _oGraphForm.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
    _oGraphForm.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
    _oGraphForm.PageUnit = GraphicsUnit.Pixel
    _oGraphForm.DrawPath(Pens.Black, _oPathForm)
    Using oBrush As New SolidBrush(Color.FromArgb(g_nRed, g_nGreen, g_nBlue))
      _oGraphForm.FillPath(oBrush, _oPathForm)
    End Using


    ' Unless the user chose a font colour, the text is black on light backgrounds and white on
    ' dark ones. Example: 200+150+50 = 400 > 360 gives black, while 100+100+100 = 300 gives white.
    If g_bFontColorSelected = False Then
      If g_nRed + g_nGreen + g_nBlue > 360 Then
        g_oFontColor = Color.Black
      Else
        g_oFontColor = Color.White
      End If
    End If

    SetImageText(sMessage, nWidth, nHeight)


    ' Close sits 25 px and stop 45 px from the right edge. Previous and next are placed around the
    ' centre using one frame width of the previous strip. Example: a 334-wide form with a 48-px
    ' strip puts previous at 167 − 16 = 151 and next at 167 + 16 − 9 = 174.
    SetCloseBitmap(g_oBitMapClose, Color.FromArgb(255, 0, 255), New Point(Me.Width - 25, 3))
    If Not g_bShowLastMessage Then
      SetStopBitmap(g_oBitMapStop, Color.FromArgb(255, 0, 255), New Point(Me.Width - 45, 3))
      SetBeforeBitmap(g_oBitMapBefore, Color.FromArgb(255, 0, 255), New Point((Me.Width / 2 - g_oBitMapBefore.Width / 3), 3))
      SetNextBitmap(g_oBitMapNext, Color.FromArgb(255, 0, 255), New Point((Me.Width / 2 + g_oBitMapBefore.Width / 3) - 9, 3))
    End If

    _oGraphForm.DrawImageUnscaled(_oBMPForm, 0, 0)

    ' BackgroundImage supplies the text and background, and Paint adds the buttons on top with
    ' double buffering.
    Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
    Me.BackgroundImage = _oBMPForm
    ' Places the popup at the bottom right of the working area, shifted by frmAH's size when the
    ' picture is shown. Example: a 1920x1040 area, frmAH 200x300 and a 334x151 form give Top 590
    ' and Left 1429.
    If g_bShowPicture Then
      Me.Top = Screen.PrimaryScreen.WorkingArea.Height - frmAH.Height - Me.Height + 1
      Me.Left = Screen.PrimaryScreen.WorkingArea.Width - frmAH.Width - Me.Width + 43
    Else
      Me.Top = Screen.PrimaryScreen.WorkingArea.Height - Me.Height
      Me.Left = Screen.PrimaryScreen.WorkingArea.Width - Me.Width - 1
    End If

    ' Each tick lasts nHeight × 33 ms for type "D" and nHeight × 61 ms otherwise, and the form
    ' closes on the fourth tick. The 100 ms branch is taken only when nHeight is 0, since / is
    ' floating division. Example: height 151 with another type gives 9211 ms per tick, about 37 s
    ' in all.
    If Not g_bShowLastMessage Then
      If nHeight / 75 = 0 Then
        tmrReadShow.Interval = 100
      Else
        If g_sMessageType = "D" Then
          tmrReadShow.Interval = nHeight * 33
        Else
          tmrReadShow.Interval = nHeight * 61
        End If
      End If
      tmrReadShow.Enabled = True
    Else
      ' In last-message mode there is no countdown, so the popup stays until it is closed.
      tmrReadShow.Enabled = False
    End If

  End Sub

  ''' <summary>
  ''' Grows nWidth and nHeight (ByRef) until the wrapped text fits or both reach the working area
  ''' minus the picture's size, then trims them to the text, and returns the height measured before
  ''' it is capped. "###" ends a caption and "£££" ends a
  ''' message part. IndexOf(...) &gt; 0 counts a marker at index 0 as
  ''' absent.
  ''' </summary>
  Private Function GetFitPictureAndText(ByVal sMessage As String, ByRef nWidth As Integer, ByRef nHeight As Integer) As Integer
    Dim i As Integer
    ' Space reserved for frmAH's picture; it is set to zero below when the picture is not shown.
    Dim nCalletroDortazaPictureHeight As Integer = frmAH.Height
    Dim nCalletroDortazaPictureWidth As Integer = frmAH.Width
    Dim nCurrentTextHeight As Integer
    Dim nPaintedTextHeight As Integer
    Dim nPaintedTextWidth As Integer
    Dim sizText As SizeF
    Dim oAHCaptionFont As Font
    Dim sTempMessage As String = sMessage
    Dim sCaption As String = g_sMessageCaption
    Dim bPaddingAdded As Boolean
    Dim fsPainter As FontStyle
    Dim nMessagePartCount As Integer
    Dim nCaptionCount As Integer
    Dim oGraphic As Graphics = Graphics.FromImage(_oBMPForm)

    fsPainter = FontStyle.Bold
    oAHCaptionFont = New Font("Tahoma", 8, fsPainter)
    _sizAHSize = _oScanBitmap.GetStringLengthInPixel(oGraphic, sCaption, oAHCaptionFont)

    If Not g_bShowPicture Then
      nCalletroDortazaPictureHeight = 0
      nCalletroDortazaPictureWidth = 0
    End If

    ' With both markers, the caption count is the pieces split on "###" minus one, and the part
    ' count is the pieces split on "£££". Each count difference adds a padding line holding "l",
    ' and equal counts add one line feed. Example: "Cap###Body£££" gives 1 caption and 1 part, so
    ' one line feed is appended.
    If sMessage.IndexOf("###") > 0 And sMessage.IndexOf("£££") > 0 Then
      Dim sCaptionSeperator() As String = {"###"}
      Dim sMessagePartSeperator() As String = {"£££"}
      Dim sMessageParts() As String

      sMessageParts = sMessage.Trim.Split(sCaptionSeperator, StringSplitOptions.RemoveEmptyEntries)
      nCaptionCount = sMessageParts.Length - 1
      sMessageParts = sMessage.Trim.Split(sMessagePartSeperator, StringSplitOptions.RemoveEmptyEntries)
      nMessagePartCount = sMessageParts.Length

      i = 0
      sMessage = sMessage.Trim.Replace("###", vbLf & vbLf).Replace("£££", vbLf)
      If Math.Abs(nCaptionCount - nMessagePartCount) > 0 Then
        For i = 1 To Math.Abs(nCaptionCount - nMessagePartCount)
          sMessage = sMessage.Insert(sMessage.Length, vbLf & "l")
        Next
      Else
        sMessage = sMessage.Insert(sMessage.Length, vbLf)
      End If

    ElseIf sMessage.IndexOf("£££") > 0 Then
      ' Drops the last three characters of the trimmed text, then removes any remaining "£££".
      ' Example: "Body£££" becomes "Body".
      sMessage = sMessage.Trim.Substring(0, sMessage.Trim.Length - 3).Replace("£££", "").Replace("###", vbLf & vbLf)
    Else
      sMessage = sMessage.Trim.Replace("£££", "").Replace("###", vbLf & vbLf)
    End If

    bPaddingAdded = False

    ' An unwrapped measurement gives one line's height and the average character width, the total
    ' width divided by the length. Each loop step then adds two average characters of width and
    ' one line of height, so a 400-px line of 100 characters widens the layout by 8 px per step.
    sizText = oGraphic.MeasureString(sMessage, g_oFont)
    nPaintedTextHeight = sizText.Height
    nPaintedTextWidth = sizText.Width / sMessage.Length

    sizText = oGraphic.MeasureString(sMessage, g_oFont, nWidth, g_oStringFormat)

    ' Growth stops once the layout is taller than the wrapped text, or once both sides exceed the
    ' area left beside the picture.
    Do Until nHeight > sizText.Height Or (Screen.PrimaryScreen.WorkingArea.Height - nCalletroDortazaPictureHeight < nHeight And Screen.PrimaryScreen.WorkingArea.Width - nCalletroDortazaPictureWidth < nWidth)
      nWidth = nWidth + nPaintedTextWidth * 2
      nHeight = nHeight + nPaintedTextHeight

      If nHeight > Screen.PrimaryScreen.WorkingArea.Height - nCalletroDortazaPictureHeight Then
        ' Height is capped one pixel past the available area so the stop condition can become
        ' true. A single padding line is added the first time this happens.
        nHeight = Screen.PrimaryScreen.WorkingArea.Height - nCalletroDortazaPictureHeight + 1
        If Not bPaddingAdded Then
          sMessage = sMessage.Insert(sMessage.Length, vbLf & "l")
          bPaddingAdded = True
        End If
      End If
      If nWidth > Screen.PrimaryScreen.WorkingArea.Width - nCalletroDortazaPictureWidth Then
        nWidth = Screen.PrimaryScreen.WorkingArea.Width - nCalletroDortazaPictureWidth + 1
      End If

      sizText = oGraphic.MeasureString(sMessage, g_oFont, nWidth, g_oStringFormat)

      If (Screen.PrimaryScreen.WorkingArea.Height - nCalletroDortazaPictureHeight < nHeight) And (Screen.PrimaryScreen.WorkingArea.Width - nCalletroDortazaPictureWidth < nWidth) Then Exit Do
    Loop

    ' When both sides overflow, the layout takes the whole available area. Otherwise it shrinks to
    ' the text height plus the link height plus 27, and to the text width plus 13.
    If Screen.PrimaryScreen.WorkingArea.Height - nCalletroDortazaPictureHeight < nHeight And _
        Screen.PrimaryScreen.WorkingArea.Width - nCalletroDortazaPictureWidth < nWidth Then
      nHeight = Screen.PrimaryScreen.WorkingArea.Height - nCalletroDortazaPictureHeight
      nWidth = Screen.PrimaryScreen.WorkingArea.Width - nCalletroDortazaPictureWidth
    Else
      If nHeight > sizText.Height Then
        nHeight = sizText.Height + _sizAHSize.Height + 27
      End If
      If nWidth > sizText.Width + 13 Then
        nWidth = sizText.Width + 13
      End If
    End If

    ' The final height comes from GetImageHeight on the unmodified text, so it matches what
    ' SetImageText will draw; it is returned before the caps below.
    nHeight = GetImageHeight(sTempMessage, nWidth, nHeight)
    nCurrentTextHeight = nHeight
    If nHeight > Screen.PrimaryScreen.WorkingArea.Height - nCalletroDortazaPictureHeight Then
      nHeight = Screen.PrimaryScreen.WorkingArea.Height - nCalletroDortazaPictureHeight
    End If
    If nWidth > Screen.PrimaryScreen.WorkingArea.Width - nCalletroDortazaPictureWidth Then
      nWidth = Screen.PrimaryScreen.WorkingArea.Width - nCalletroDortazaPictureWidth
    End If
    oGraphic.Dispose()
    Return nCurrentTextHeight
  End Function

  ''' <summary>
  ''' Tints each pixel by scaling the target channels by the pixel's own channels. Example: target
  ''' red 200 on a source red of 128 gives about 100. Pure black and pixels of exactly (0,1,0) are
  ''' left unchanged, except that with bBlackToWhite the (0,1,0) pixels take oTempColor or
  ''' g_oFontColor. The bitmap is changed in place and returned, and written pixels become opaque.
  ''' </summary>
  Public Function ChangeColor(ByRef oBitmap As Bitmap, ByVal nRed As Integer, _
                               ByVal nGreen As Integer, ByVal nBlue As Integer, _
                               ByVal oTempColor As Color, _
                               Optional ByVal bBlackToWhite As Boolean = False, _
                               Optional ByVal bTempColor As Boolean = False) As Image
    Dim nY As Integer
    Dim nX As Integer
    Dim oColor As Color
    Dim nBlue2 As Integer
    Dim nGreen2 As Integer
    Dim nRed2 As Integer

    For nY = 0 To oBitmap.Size.Height - 1
      For nX = 0 To oBitmap.Size.Width - 1
        oColor = oBitmap.GetPixel(nX, nY)
        nRed2 = oColor.R
        nGreen2 = oColor.G
        nBlue2 = oColor.B

        If Not bBlackToWhite Then
          If (nRed2 = 0 And nGreen2 = 0 And nBlue2 = 0) Or _
             (nRed2 = 0 And nGreen2 = 1 And nBlue2 = 0) Then
          Else
            oBitmap.SetPixel(nX, nY, _
              Color.FromArgb((nRed * (nRed2 / 255)), _
                           (nGreen * (nGreen2 / 255)), _
                           (nBlue * (nBlue2 / 255))))
          End If
        Else
          If (nRed2 = 0 And nGreen2 = 0 And nBlue2 = 0) Then
          ElseIf (nRed2 = 0 And nGreen2 = 1 And nBlue2 = 0) Then
            If bTempColor Then
              oBitmap.SetPixel(nX, nY, Color.FromArgb(oTempColor.R, oTempColor.G, oTempColor.B))
            Else
              oBitmap.SetPixel(nX, nY, Color.FromArgb(g_oFontColor.R, g_oFontColor.G, g_oFontColor.B))
            End If
          Else
            oBitmap.SetPixel(nX, nY, _
              Color.FromArgb((nRed * (nRed2 / 255)), _
                           (nGreen * (nGreen2 / 255)), _
                           (nBlue * (nBlue2 / 255))))
          End If
        End If

      Next
    Next

    Return oBitmap
  End Function

  ''' <summary>
  ''' Refills the existing outline with the current colour, reloads the pictures, re-places the
  ''' strips and redraws the kept text at the form's present size. Any exception closes this form,
  ''' and closes frmAH too when the picture is shown.
  ''' </summary>
  Public Sub ChangeFonColor()
    Dim bError As Boolean = False
    Try
      _oGraphForm.FillPath(New SolidBrush(Color.FromArgb(g_nRed, g_nGreen, g_nBlue)), _oPathForm)
      frmAH.LoadPictures()
      SetCloseBitmap(g_oBitMapClose, Color.FromArgb(255, 0, 255), New Point(Me.Width - 25, 3))
      If Not g_bShowLastMessage Then
        SetStopBitmap(g_oBitMapStop, Color.FromArgb(255, 0, 255), New Point(Me.Width - 45, 3))

        SetBeforeBitmap(g_oBitMapBefore, Color.FromArgb(255, 0, 255), New Point((Me.Width / 2 - g_oBitMapBefore.Width / 3), 3))
        SetNextBitmap(g_oBitMapNext, Color.FromArgb(255, 0, 255), New Point((Me.Width / 2 + g_oBitMapNext.Width / 3) - 9, 3))
      End If
      If Not g_bShowSystemBaloon Or g_bShowLastMessage Then
        SetImageText(_sMessage, Me.Width, Me.Height)
      End If
    Catch ex As Exception
      Me.Close()
      If g_bShowPicture Then
        frmAH.Close()
      End If
    End Try

  End Sub

  ''' <summary>
  ''' A font change alters every measured size, so the whole layout is rebuilt rather than just
  ''' redrawn.
  ''' </summary>
  Public Sub ChangeFontType()
    frmAH.LoadPictures()
    SetGraphAndText()
  End Sub

  ''' <summary>
  ''' Adds up heights in the same order SetImageText draws: a 23-px top margin, then the caption
  ''' before "###" plus 7, then the body after it plus 7, then the link line. Example: a 15-px
  ''' caption, a 45-px body and a 13-px link give 23+15+7+45+7+13 = 110.
  ''' </summary>
  Public Function GetImageHeight(ByVal sMessage As String, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    Dim sTextMessages() As String
    Dim sngSizCaption As SizeF
    Dim oAHCaptionFont As Font
    Dim sCaption As String = "Calletro Hulûsi"
    Dim fsPainter As FontStyle
    Dim nMessageCount As Integer
    Dim nTextHeight As Integer
    Dim nFlag As Integer
    Dim sFirstPart As String
    Dim sSecondPart As String
    Dim i As Integer

    Dim sMessagePartSeperator() As String = {"£££"}
    Dim oGraphic As Graphics = Graphics.FromImage(_oBMPForm)
    sTextMessages = sMessage.Split(sMessagePartSeperator, StringSplitOptions.RemoveEmptyEntries)

    ' Upper bound, so the value is the number of "£££" pieces minus one and the loop below runs
    ' once per piece.
    nMessageCount = sTextMessages.GetUpperBound(0)
    '--------------------------------------------
    ' Measure everything
    '--------------------------------------------
    If Not g_bShowLastMessage Then
      nTextHeight = 23
      nFlag = sMessage.IndexOf("###")
      If nFlag > 0 Then
        sFirstPart = sMessage.Substring(0, nFlag).Replace("£££", "")
        sngSizCaption = oGraphic.MeasureString(sFirstPart.Trim, g_oFont, nWidth, g_oStringFormat)
        nTextHeight = nTextHeight + sngSizCaption.Height + 7
      Else
        ' A value of −3 makes Substring(nFlag + 3) start at 0, so the whole text counts as body.
        nFlag = -3
      End If
      sSecondPart = sMessage.Substring(nFlag + 3).Replace("£££", "")
      sngSizCaption = oGraphic.MeasureString(sSecondPart.Trim, g_oFont, nWidth, g_oStringFormat)
      nTextHeight = nTextHeight + sngSizCaption.Height + 7
    Else
      nTextHeight = 23
      Dim sCaptionPart As String
      Dim sMessagePart As String

      For i = 0 To nMessageCount
        sMessage = GetLastMessage(i)
        nFlag = sMessage.IndexOf("###")
        sCaptionPart = ""
        sMessagePart = ""
        If nFlag > 0 Then
          sCaptionPart = sMessage.Substring(0, nFlag)
          sMessagePart = sMessage.Substring(nFlag + 3).Replace("£££", "")
        Else
          sMessagePart = sMessage.Replace("£££", "")
        End If
        If sCaptionPart.Trim.Length > 0 Then
          sngSizCaption = oGraphic.MeasureString(sCaptionPart.Trim, g_oFont, nWidth, g_oStringFormat)
          nTextHeight = nTextHeight + sngSizCaption.Height + 7
        End If
        sngSizCaption = oGraphic.MeasureString(sMessagePart.Trim, g_oFont, nWidth, g_oStringFormat)
        ' Each entry adds its body plus 17, plus a 23-px gap before the next entry. The last entry
        ' takes back both and keeps 7, matching SetImageText.
        nTextHeight = nTextHeight + sngSizCaption.Height + 17
        nTextHeight = nTextHeight + 23
        If nMessageCount = i Then
          nTextHeight = nTextHeight - 23 - 17 + 7
        End If
      Next
    End If

    fsPainter = FontStyle.Bold Or FontStyle.Underline
    oAHCaptionFont = New Font("Tahoma", 8, fsPainter)

    ' Also stores the link size, which SetImageText measures again with the same font.
    _sizAHSize = oGraphic.MeasureString(sCaption.Trim, oAHCaptionFont, nWidth, g_oStringFormat)

    nTextHeight = nTextHeight + _sizAHSize.Height

    oGraphic.Dispose()
    Return nTextHeight
  End Function

  ''' <summary>
  ''' Entry i of the last messages as SetGraphAndText joins them: a blank entry 1 is left out, so
  ''' the parts after entry 0 then come from one entry further on.
  ''' </summary>
  Private Function GetLastMessage(ByVal i As Integer) As String
    If i > 0 AndAlso (g_sLastMessage(1) Is Nothing OrElse g_sLastMessage(1).Trim.Length = 0) Then i = i + 1
    Return g_sLastMessage(i)
  End Function

  ''' <summary>
  ''' Draws the text on _oGraphForm laid out as GetImageHeight measures it, then the author link
  ''' at the bottom, where MouseMove and MouseUp look for it.
  ''' </summary>
  Public Sub SetImageText(ByVal sMessage As String, ByVal nWidth As Integer, ByVal nHeight As Integer)
    Dim sMessagePartSeperator() As String = {"£££"}
    ' Counts the last-message entries the same way GetImageHeight does, so both loops cover the
    ' same entries.
    Dim nMessageCount As Integer = sMessage.Split(sMessagePartSeperator, StringSplitOptions.RemoveEmptyEntries).GetUpperBound(0)
    Dim oBrush As New SolidBrush(g_oFontColor)
    Dim oAHFont As New Font("Tahoma", 8, FontStyle.Bold Or FontStyle.Underline)
    Dim nTop As Integer = 23
    Dim nFlag As Integer
    Dim i As Integer

    If Not g_bShowLastMessage Then
      nFlag = sMessage.IndexOf("###")
      If nFlag > 0 Then
        nTop = DrawTextPart(sMessage.Substring(0, nFlag).Replace("£££", ""), oBrush, nWidth, nTop) + 7
      Else
        nFlag = -3
      End If
      nTop = DrawTextPart(sMessage.Substring(nFlag + 3).Replace("£££", ""), oBrush, nWidth, nTop) + 7
    Else
      For i = 0 To nMessageCount
        sMessage = GetLastMessage(i)
        nFlag = sMessage.IndexOf("###")
        If nFlag > 0 Then
          If sMessage.Substring(0, nFlag).Trim.Length > 0 Then
            nTop = DrawTextPart(sMessage.Substring(0, nFlag), oBrush, nWidth, nTop) + 7
          End If
        Else
          nFlag = -3
        End If
        ' Same spacing as GetImageHeight: body plus 17 plus a 23-px gap, and the last entry ends 7
        ' px below its body.
        nTop = DrawTextPart(sMessage.Substring(nFlag + 3).Replace("£££", ""), oBrush, nWidth, nTop) + 17 + 23
        If nMessageCount = i Then
          nTop = nTop - 23 - 17 + 7
        End If
      Next
    End If

    _sizAHSize = _oGraphForm.MeasureString("Calletro Hulûsi", oAHFont, nWidth, g_oStringFormat)
    ' The link goes 6 px from the left, just under the text. MouseMove and MouseUp use this point
    ' and _sizAHSize as its hit box.
    _oPointAHLocation = New Point(6, nTop)
    _oGraphForm.DrawString("Calletro Hulûsi", oAHFont, oBrush, New RectangleF(_oPointAHLocation, _sizAHSize), g_oStringFormat)
  End Sub

  ''' <summary>
  ''' Draws one part, trimmed and wrapped at nWidth as GetImageHeight measures it, at nTop and
  ''' returns the top of what follows.
  ''' </summary>
  Private Function DrawTextPart(ByVal sText As String, ByVal oBrush As Brush, ByVal nWidth As Integer, ByVal nTop As Integer) As Integer
    ' The draw box is exactly the measured height, so the returned top is where the next part
    ' starts.
    Dim oSize As SizeF = _oGraphForm.MeasureString(sText.Trim, g_oFont, nWidth, g_oStringFormat)
    _oGraphForm.DrawString(sText.Trim, g_oFont, oBrush, New RectangleF(6, nTop, nWidth, oSize.Height), g_oStringFormat)
    Return nTop + oSize.Height
  End Function

  ''' <summary>
  ''' Ticks 1 to 3 only repaint the stop button with the next countdown frame. On the fourth tick
  ''' m_nPos is held at 4, the countdown stops and frmAH's timer restarts. This form then fades and
  ''' closes, and frmAH fades and hides if it is visible.
  ''' </summary>
  Private Sub tmrReadShow_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrReadShow.Tick
    m_nPos = m_nPos + 1
    If m_nPos > 3 Then
      m_nPos = 4
      frmAH.tmrOpenMessage.Start()
      tmrReadShow.Enabled = False
      With _oFadeShine
        .FadeForm(Me, 0)
        Me.Close()
        If g_bShowPicture Or frmAH.Opacity > 0 Then
          .FadeForm(frmAH, 0)
          frmAH.Hide()
        End If
      End With
    Else
      Me.Refresh()
    End If

  End Sub

  ''' <summary>
  ''' Stops frmAH's message timer before the data work; nothing in this handler starts it again.
  ''' </summary>
  Private Sub cmdManuple_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdManuple.Click
    Dim oReadData As New clsReadData
    frmAH.tmrOpenMessage.Stop()
    oReadData.ManipulateData()
  End Sub
End Class
