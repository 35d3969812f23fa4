<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAH
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tmrOpenMessage = New System.Windows.Forms.Timer(Me.components)
        Me.niAH = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.cmsAH = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuOrder = New System.Windows.Forms.ToolStripComboBox()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMessageType = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTypeY = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTypeD = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOrderType = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInTurn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRandom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowPicture = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSystemBaloon = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLastMessage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBackColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFont = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFontColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpacity = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShine = New System.Windows.Forms.ToolStripComboBox()
        Me.mnuStop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStartUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsAH.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrOpenMessage
        '
        Me.tmrOpenMessage.Interval = 30000
        '
        'niAH
        '
        Me.niAH.ContextMenuStrip = Me.cmsAH
        Me.niAH.Text = "Prisavik"
        '
        'cmsAH
        '
        Me.cmsAH.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOrder, Me.mnuMessageType, Me.mnuOrderType, Me.mnuShowPicture, Me.mnuSystemBaloon, Me.mnuLastMessage, Me.mnuBackColor, Me.mnuFont, Me.mnuFontColor, Me.mnuOpacity, Me.mnuStop, Me.mnuStartUp, Me.mnuExit})
        Me.cmsAH.Name = "cmsAH"
        '
        'mnuOrder
        '
        Me.mnuOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.mnuOrder.Name = "mnuOrder"
        Me.mnuOrder.Size = New System.Drawing.Size(300, 23)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Text = "Çıkış"
        '
        'mnuMessageType
        '
        Me.mnuMessageType.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTypeY, Me.mnuTypeD})
        Me.mnuMessageType.Name = "mnuMessageType"
        Me.mnuMessageType.Text = "Mesaj Tipi"
        '
        'mnuTypeY
        '
        Me.mnuTypeY.Name = "mnuTypeY"
        Me.mnuTypeY.Text = "Y"
        '
        'mnuTypeD
        '
        Me.mnuTypeD.Name = "mnuTypeD"
        Me.mnuTypeD.Text = "D"
        '
        'mnuOrderType
        '
        Me.mnuOrderType.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuInTurn, Me.mnuRandom})
        Me.mnuOrderType.Name = "mnuOrderType"
        Me.mnuOrderType.Text = "Sıralama"
        '
        'mnuInTurn
        '
        Me.mnuInTurn.Name = "mnuInTurn"
        Me.mnuInTurn.Text = "Sırayla"
        '
        'mnuRandom
        '
        Me.mnuRandom.Name = "mnuRandom"
        Me.mnuRandom.Text = "En Az Okunanlardan Rastgele"
        '
        'mnuShowPicture
        '
        Me.mnuShowPicture.CheckOnClick = True
        Me.mnuShowPicture.Name = "mnuShowPicture"
        Me.mnuShowPicture.Text = "Resmi Göster"
        '
        'mnuSystemBaloon
        '
        Me.mnuSystemBaloon.CheckOnClick = True
        Me.mnuSystemBaloon.Name = "mnuSystemBaloon"
        Me.mnuSystemBaloon.Text = "Sistem Balonunda Göster"
        '
        'mnuLastMessage
        '
        Me.mnuLastMessage.Name = "mnuLastMessage"
        Me.mnuLastMessage.Text = "Son Mesajlar"
        '
        'mnuBackColor
        '
        Me.mnuBackColor.Name = "mnuBackColor"
        Me.mnuBackColor.Text = "Arka Plan Rengi..."
        '
        'mnuFont
        '
        Me.mnuFont.Name = "mnuFont"
        Me.mnuFont.Text = "Yazı Tipi..."
        '
        'mnuFontColor
        '
        Me.mnuFontColor.Name = "mnuFontColor"
        Me.mnuFontColor.Text = "Yazı Rengi..."
        '
        'mnuOpacity
        '
        Me.mnuOpacity.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShine})
        Me.mnuOpacity.Name = "mnuOpacity"
        Me.mnuOpacity.Text = "Saydamlık"
        '
        'mnuShine
        '
        Me.mnuShine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.mnuShine.Name = "mnuShine"
        '
        'mnuStop
        '
        Me.mnuStop.CheckOnClick = True
        Me.mnuStop.Name = "mnuStop"
        Me.mnuStop.Text = "Durdur"
        '
        'mnuStartUp
        '
        Me.mnuStartUp.CheckOnClick = True
        Me.mnuStartUp.Name = "mnuStartUp"
        Me.mnuStartUp.Text = "Windows ile Başlat"
        '
        'frmAH
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(120, 160)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmAH"
        Me.Opacity = 0.0R
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.cmsAH.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmrOpenMessage As System.Windows.Forms.Timer
    Friend WithEvents niAH As System.Windows.Forms.NotifyIcon
    Friend WithEvents cmsAH As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuOrder As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMessageType As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTypeY As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTypeD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOrderType As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInTurn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRandom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowPicture As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSystemBaloon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLastMessage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBackColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFontColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpacity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShine As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents mnuStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStartUp As System.Windows.Forms.ToolStripMenuItem
End Class
