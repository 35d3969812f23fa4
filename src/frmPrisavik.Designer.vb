<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrisavik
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
        Me.tmrReadShow = New System.Windows.Forms.Timer(Me.components)
        Me.cmdManuple = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tmrReadShow
        '
        Me.tmrReadShow.Interval = 1500
        '
        'cmdManuple
        '
        Me.cmdManuple.Enabled = False
        Me.cmdManuple.Location = New System.Drawing.Point(12, 32333)
        Me.cmdManuple.Name = "cmdManuple"
        Me.cmdManuple.Size = New System.Drawing.Size(75, 23)
        Me.cmdManuple.TabIndex = 0
        Me.cmdManuple.Text = "Manuple"
        Me.cmdManuple.UseVisualStyleBackColor = True
        Me.cmdManuple.Visible = False
        '
        'frmPrisavik
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(1, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(265, 117)
        Me.Controls.Add(Me.cmdManuple)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmPrisavik"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(1, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmrReadShow As System.Windows.Forms.Timer
    Friend WithEvents cmdManuple As System.Windows.Forms.Button
End Class
