<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uiGcode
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.gcodeT = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.z = New System.Windows.Forms.PictureBox()
        Me.xy = New System.Windows.Forms.PictureBox()
        Me.clearb = New System.Windows.Forms.Button()
        Me.resetb = New System.Windows.Forms.Button()
        Me.playb = New System.Windows.Forms.Button()
        Me.insb = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.nameT = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.z, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(455, 244)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'gcodeT
        '
        Me.gcodeT.AcceptsReturn = True
        Me.gcodeT.AcceptsTab = True
        Me.gcodeT.Location = New System.Drawing.Point(414, 35)
        Me.gcodeT.Multiline = True
        Me.gcodeT.Name = "gcodeT"
        Me.gcodeT.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.gcodeT.Size = New System.Drawing.Size(201, 203)
        Me.gcodeT.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(411, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "G-code"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(198, 196)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(11, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "°"
        '
        'z
        '
        Me.z.Image = My.Resources.Resources.control_z
        Me.z.Location = New System.Drawing.Point(268, 35)
        Me.z.Name = "z"
        Me.z.Size = New System.Drawing.Size(59, 244)
        Me.z.TabIndex = 7
        Me.z.TabStop = False
        '
        'xy
        '
        Me.xy.Image = My.Resources.Resources.control_xy
        Me.xy.Location = New System.Drawing.Point(12, 35)
        Me.xy.Name = "xy"
        Me.xy.Size = New System.Drawing.Size(249, 244)
        Me.xy.TabIndex = 6
        Me.xy.TabStop = False
        '
        'clearb
        '
        Me.clearb.Location = New System.Drawing.Point(333, 158)
        Me.clearb.Name = "clearb"
        Me.clearb.Size = New System.Drawing.Size(75, 23)
        Me.clearb.TabIndex = 8
        Me.clearb.Text = "Clear"
        Me.clearb.UseVisualStyleBackColor = True
        '
        'resetb
        '
        Me.resetb.Location = New System.Drawing.Point(333, 100)
        Me.resetb.Name = "resetb"
        Me.resetb.Size = New System.Drawing.Size(75, 23)
        Me.resetb.TabIndex = 9
        Me.resetb.Text = "Home"
        Me.resetb.UseVisualStyleBackColor = True
        '
        'playb
        '
        Me.playb.Location = New System.Drawing.Point(333, 129)
        Me.playb.Name = "playb"
        Me.playb.Size = New System.Drawing.Size(75, 23)
        Me.playb.TabIndex = 10
        Me.playb.Text = "Play"
        Me.playb.UseVisualStyleBackColor = True
        '
        'insb
        '
        Me.insb.Location = New System.Drawing.Point(333, 71)
        Me.insb.Name = "insb"
        Me.insb.Size = New System.Drawing.Size(75, 23)
        Me.insb.TabIndex = 11
        Me.insb.Text = "Add Point"
        Me.insb.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Name:"
        '
        'nameT
        '
        Me.nameT.Location = New System.Drawing.Point(56, 6)
        Me.nameT.Name = "nameT"
        Me.nameT.Size = New System.Drawing.Size(112, 20)
        Me.nameT.TabIndex = 13
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(333, 33)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "Connect"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'uiGcode
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(613, 285)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.nameT)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.insb)
        Me.Controls.Add(Me.playb)
        Me.Controls.Add(Me.resetb)
        Me.Controls.Add(Me.clearb)
        Me.Controls.Add(Me.z)
        Me.Controls.Add(Me.xy)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.gcodeT)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "uiGcode"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "G-code Wizard"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.z, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents gcodeT As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents xy As System.Windows.Forms.PictureBox
    Friend WithEvents z As System.Windows.Forms.PictureBox
    Friend WithEvents clearb As System.Windows.Forms.Button
    Friend WithEvents resetb As System.Windows.Forms.Button
    Friend WithEvents playb As System.Windows.Forms.Button
    Friend WithEvents insb As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents nameT As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button

End Class
