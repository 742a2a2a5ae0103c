<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class singleexe
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.mainF = New System.Windows.Forms.FlowLayoutPanel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.appLogo = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'mainF
        '
        Me.mainF.Location = New System.Drawing.Point(1, 12)
        Me.mainF.Name = "mainF"
        Me.mainF.Size = New System.Drawing.Size(116, 27)
        Me.mainF.TabIndex = 7
        Me.mainF.Visible = False
        '
        'Timer1
        '
        '
        'appLogo
        '
        Me.appLogo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.appLogo.AutoSize = True
        Me.appLogo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.appLogo.Location = New System.Drawing.Point(681, 540)
        Me.appLogo.Name = "appLogo"
        Me.appLogo.Size = New System.Drawing.Size(0, 16)
        Me.appLogo.TabIndex = 8
        '
        'singleexe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(742, 556)
        Me.Controls.Add(Me.appLogo)
        Me.Controls.Add(Me.mainF)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "singleexe"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "12Blocks Runtime"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mainF As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents appLogo As System.Windows.Forms.Label
End Class
