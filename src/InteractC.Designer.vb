<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InteractC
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
        Me.speed = New System.Windows.Forms.TextBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.beepB = New System.Windows.Forms.Button
        Me.freq = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.time = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.action2T = New System.Windows.Forms.TextBox
        Me.action2B = New System.Windows.Forms.Button
        Me.action1T = New System.Windows.Forms.TextBox
        Me.action1B = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.timemm = New System.Windows.Forms.TextBox
        Me.interruptC = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.scriptT = New System.Windows.Forms.TextBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.clearB = New System.Windows.Forms.Button
        Me.insertB = New System.Windows.Forms.Button
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'speed
        '
        Me.speed.Location = New System.Drawing.Point(51, 95)
        Me.speed.Name = "speed"
        Me.speed.Size = New System.Drawing.Size(79, 20)
        Me.speed.TabIndex = 3
        Me.speed.Text = "100"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(139, 13)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "Forward"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'beepB
        '
        Me.beepB.Location = New System.Drawing.Point(48, 27)
        Me.beepB.Name = "beepB"
        Me.beepB.Size = New System.Drawing.Size(75, 23)
        Me.beepB.TabIndex = 5
        Me.beepB.Text = "Beep"
        Me.beepB.UseVisualStyleBackColor = True
        '
        'freq
        '
        Me.freq.Location = New System.Drawing.Point(145, 29)
        Me.freq.Name = "freq"
        Me.freq.Size = New System.Drawing.Size(100, 20)
        Me.freq.TabIndex = 6
        Me.freq.Text = "440"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(229, 39)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "Right"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(139, 68)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 9
        Me.Button4.Text = "Backward"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(42, 40)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(75, 23)
        Me.Button5.TabIndex = 10
        Me.Button5.Text = "Left"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(139, 42)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(75, 23)
        Me.Button6.TabIndex = 11
        Me.Button6.Text = "Stop"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 98)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Speed:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(159, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Time:"
        '
        'time
        '
        Me.time.Location = New System.Drawing.Point(204, 95)
        Me.time.Name = "time"
        Me.time.Size = New System.Drawing.Size(78, 20)
        Me.time.TabIndex = 13
        Me.time.Text = "100"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.action2T)
        Me.GroupBox1.Controls.Add(Me.action2B)
        Me.GroupBox1.Controls.Add(Me.action1T)
        Me.GroupBox1.Controls.Add(Me.action1B)
        Me.GroupBox1.Controls.Add(Me.freq)
        Me.GroupBox1.Controls.Add(Me.beepB)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 220)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(374, 112)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Actions"
        '
        'action2T
        '
        Me.action2T.Location = New System.Drawing.Point(144, 87)
        Me.action2T.Name = "action2T"
        Me.action2T.Size = New System.Drawing.Size(100, 20)
        Me.action2T.TabIndex = 10
        Me.action2T.Text = "440"
        '
        'action2B
        '
        Me.action2B.Location = New System.Drawing.Point(48, 85)
        Me.action2B.Name = "action2B"
        Me.action2B.Size = New System.Drawing.Size(75, 23)
        Me.action2B.TabIndex = 9
        Me.action2B.Text = "Set servo 2"
        Me.action2B.UseVisualStyleBackColor = True
        '
        'action1T
        '
        Me.action1T.Location = New System.Drawing.Point(144, 58)
        Me.action1T.Name = "action1T"
        Me.action1T.Size = New System.Drawing.Size(100, 20)
        Me.action1T.TabIndex = 8
        Me.action1T.Text = "440"
        '
        'action1B
        '
        Me.action1B.Location = New System.Drawing.Point(48, 55)
        Me.action1B.Name = "action1B"
        Me.action1B.Size = New System.Drawing.Size(75, 23)
        Me.action1B.TabIndex = 7
        Me.action1B.Text = "Set servo 1"
        Me.action1B.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.timemm)
        Me.GroupBox2.Controls.Add(Me.interruptC)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.time)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.Button6)
        Me.GroupBox2.Controls.Add(Me.Button5)
        Me.GroupBox2.Controls.Add(Me.Button4)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.speed)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 51)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(374, 163)
        Me.GroupBox2.TabIndex = 16
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Move"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(24, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(170, 13)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "Time to motion converter for script:"
        '
        'timemm
        '
        Me.timemm.Location = New System.Drawing.Point(204, 137)
        Me.timemm.Name = "timemm"
        Me.timemm.Size = New System.Drawing.Size(78, 20)
        Me.timemm.TabIndex = 11
        Me.timemm.Text = "10"
        '
        'interruptC
        '
        Me.interruptC.AutoSize = True
        Me.interruptC.Checked = True
        Me.interruptC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.interruptC.Location = New System.Drawing.Point(27, 121)
        Me.interruptC.Name = "interruptC"
        Me.interruptC.Size = New System.Drawing.Size(149, 17)
        Me.interruptC.TabIndex = 15
        Me.interruptC.Text = "Don't interrupt movements"
        Me.interruptC.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(377, 39)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Click button to control the robot and create a script.  The script can be inserte" & _
            "d as blocks into your program"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Panel1)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 457)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(374, 229)
        Me.GroupBox3.TabIndex = 17
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Sensors"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 16)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(368, 210)
        Me.Panel1.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Code:"
        '
        'scriptT
        '
        Me.scriptT.Location = New System.Drawing.Point(47, 22)
        Me.scriptT.Name = "scriptT"
        Me.scriptT.Size = New System.Drawing.Size(293, 20)
        Me.scriptT.TabIndex = 17
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.clearB)
        Me.GroupBox4.Controls.Add(Me.insertB)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.scriptT)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 338)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(374, 113)
        Me.GroupBox4.TabIndex = 18
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Script"
        '
        'clearB
        '
        Me.clearB.Location = New System.Drawing.Point(47, 48)
        Me.clearB.Name = "clearB"
        Me.clearB.Size = New System.Drawing.Size(136, 23)
        Me.clearB.TabIndex = 19
        Me.clearB.Text = "Clear"
        Me.clearB.UseVisualStyleBackColor = True
        '
        'insertB
        '
        Me.insertB.Location = New System.Drawing.Point(204, 48)
        Me.insertB.Name = "insertB"
        Me.insertB.Size = New System.Drawing.Size(136, 23)
        Me.insertB.TabIndex = 18
        Me.insertB.Text = "Insert into program"
        Me.insertB.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(258, 721)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 21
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
        'InteractC
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(416, 762)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InteractC"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Control the Device"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents speed As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents beepB As System.Windows.Forms.Button
    Friend WithEvents freq As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents time As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents scriptT As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents insertB As System.Windows.Forms.Button
    Friend WithEvents clearB As System.Windows.Forms.Button
    Friend WithEvents action2T As System.Windows.Forms.TextBox
    Friend WithEvents action2B As System.Windows.Forms.Button
    Friend WithEvents action1T As System.Windows.Forms.TextBox
    Friend WithEvents action1B As System.Windows.Forms.Button
    Friend WithEvents interruptC As System.Windows.Forms.CheckBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents timemm As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
