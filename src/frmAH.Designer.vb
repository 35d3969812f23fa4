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
        Me.cmsAH.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOrder, Me.mnuExit})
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
        'frmAH
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(120, 160)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmAH"
        Me.Opacity = 0.0R
        Me.ShowIcon = False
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
End Class
