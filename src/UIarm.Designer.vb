<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UIarm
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
        Me.actValueT = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Configl = New System.Windows.Forms.Label()
        Me.lengthT = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.timePanel = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Control = New System.Windows.Forms.GroupBox()
        Me.nameT = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.conStat = New System.Windows.Forms.Label()
        Me.Update = New System.Windows.Forms.CheckBox()
        Me.gripB = New System.Windows.Forms.HScrollBar()
        Me.baseB = New System.Windows.Forms.HScrollBar()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lengthsT = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.framel = New System.Windows.Forms.Label()
        Me.framesT = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.servoMap = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.selectB = New System.Windows.Forms.Button()
        Me.addB = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.clearB = New System.Windows.Forms.Button()
        Me.restartB = New System.Windows.Forms.Button()
        Me.pauseB = New System.Windows.Forms.Button()
        Me.loopB = New System.Windows.Forms.Button()
        Me.playB = New System.Windows.Forms.Button()
        Me.Control.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.lengthsT.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'actValueT
        '
        Me.actValueT.Location = New System.Drawing.Point(3, 240)
        Me.actValueT.Name = "actValueT"
        Me.actValueT.ReadOnly = True
        Me.actValueT.Size = New System.Drawing.Size(203, 20)
        Me.actValueT.TabIndex = 27
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(76, 3)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(86, 13)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "arm/elbow/hand"
        '
        'Configl
        '
        Me.Configl.AutoSize = True
        Me.Configl.Location = New System.Drawing.Point(6, 3)
        Me.Configl.Name = "Configl"
        Me.Configl.Size = New System.Drawing.Size(51, 13)
        Me.Configl.TabIndex = 26
        Me.Configl.Text = "Lengths: "
        '
        'lengthT
        '
        Me.lengthT.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lengthT.Location = New System.Drawing.Point(6, 19)
        Me.lengthT.Multiline = True
        Me.lengthT.Name = "lengthT"
        Me.lengthT.Size = New System.Drawing.Size(173, 213)
        Me.lengthT.TabIndex = 23
        Me.lengthT.Text = "3 4.75 4.75 5.75 1.0"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(313, 370)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(162, 13)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Right click on a frame to delete it"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(313, 392)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(199, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Right click on the timeline to add a frame"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 392)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(169, 13)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Left drag a frame to move it in time"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 370)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(139, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Left click a frame to select it"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 226)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(282, 13)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Right drag arm joints to move arm using inverse kinematics"
        '
        'timePanel
        '
        Me.timePanel.Location = New System.Drawing.Point(6, 48)
        Me.timePanel.Name = "timePanel"
        Me.timePanel.Size = New System.Drawing.Size(626, 183)
        Me.timePanel.TabIndex = 14
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(13, 68)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(308, 128)
        Me.Panel2.TabIndex = 15
        '
        'Control
        '
        Me.Control.Controls.Add(Me.nameT)
        Me.Control.Controls.Add(Me.Label12)
        Me.Control.Controls.Add(Me.conStat)
        Me.Control.Controls.Add(Me.Update)
        Me.Control.Controls.Add(Me.gripB)
        Me.Control.Controls.Add(Me.baseB)
        Me.Control.Controls.Add(Me.Label10)
        Me.Control.Controls.Add(Me.Label1)
        Me.Control.Controls.Add(Me.Label9)
        Me.Control.Controls.Add(Me.Panel2)
        Me.Control.Controls.Add(Me.Label2)
        Me.Control.Location = New System.Drawing.Point(257, 12)
        Me.Control.Name = "Control"
        Me.Control.Size = New System.Drawing.Size(339, 277)
        Me.Control.TabIndex = 32
        Me.Control.TabStop = False
        Me.Control.Text = "Control"
        '
        'nameT
        '
        Me.nameT.Location = New System.Drawing.Point(78, 42)
        Me.nameT.Name = "nameT"
        Me.nameT.Size = New System.Drawing.Size(142, 20)
        Me.nameT.TabIndex = 49
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(10, 47)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(38, 13)
        Me.Label12.TabIndex = 48
        Me.Label12.Text = "Name:"
        '
        'conStat
        '
        Me.conStat.AutoSize = True
        Me.conStat.Location = New System.Drawing.Point(227, 24)
        Me.conStat.Name = "conStat"
        Me.conStat.Size = New System.Drawing.Size(94, 13)
        Me.conStat.TabIndex = 47
        Me.conStat.Text = "Connection Status"
        '
        'Update
        '
        Me.Update.AutoSize = True
        Me.Update.Location = New System.Drawing.Point(13, 24)
        Me.Update.Name = "Update"
        Me.Update.Size = New System.Drawing.Size(107, 17)
        Me.Update.TabIndex = 41
        Me.Update.Text = "Update Real Arm"
        Me.Update.UseVisualStyleBackColor = True
        '
        'gripB
        '
        Me.gripB.Location = New System.Drawing.Point(209, 245)
        Me.gripB.Maximum = 180
        Me.gripB.Minimum = -179
        Me.gripB.Name = "gripB"
        Me.gripB.Size = New System.Drawing.Size(112, 21)
        Me.gripB.TabIndex = 40
        '
        'baseB
        '
        Me.baseB.Location = New System.Drawing.Point(47, 245)
        Me.baseB.Maximum = 180
        Me.baseB.Minimum = -179
        Me.baseB.Name = "baseB"
        Me.baseB.Size = New System.Drawing.Size(112, 21)
        Me.baseB.TabIndex = 39
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(162, 253)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(44, 13)
        Me.Label10.TabIndex = 38
        Me.Label10.Text = "Gripper:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 253)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "Base:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(10, 204)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(245, 13)
        Me.Label9.TabIndex = 36
        Me.Label9.Text = "Left drag arm joints to manipulate just that segment"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(3, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(248, 277)
        Me.GroupBox1.TabIndex = 33
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "3D Model"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lengthsT)
        Me.GroupBox2.Location = New System.Drawing.Point(602, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(199, 277)
        Me.GroupBox2.TabIndex = 34
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Configuration"
        '
        'lengthsT
        '
        Me.lengthsT.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lengthsT.Controls.Add(Me.TabPage1)
        Me.lengthsT.Controls.Add(Me.TabPage2)
        Me.lengthsT.Controls.Add(Me.TabPage3)
        Me.lengthsT.Location = New System.Drawing.Point(0, 22)
        Me.lengthsT.Name = "lengthsT"
        Me.lengthsT.SelectedIndex = 0
        Me.lengthsT.Size = New System.Drawing.Size(194, 249)
        Me.lengthsT.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.framel)
        Me.TabPage1.Controls.Add(Me.framesT)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(186, 223)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Frames"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'framel
        '
        Me.framel.AutoSize = True
        Me.framel.Location = New System.Drawing.Point(3, 3)
        Me.framel.Name = "framel"
        Me.framel.Size = New System.Drawing.Size(68, 13)
        Me.framel.TabIndex = 25
        Me.framel.Text = "Frame: Time "
        '
        'framesT
        '
        Me.framesT.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.framesT.Location = New System.Drawing.Point(3, 24)
        Me.framesT.Multiline = True
        Me.framesT.Name = "framesT"
        Me.framesT.Size = New System.Drawing.Size(177, 193)
        Me.framesT.TabIndex = 15
        Me.framesT.Text = "1.90 194 83 12 3 1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3.54 269 48 49 75 1 " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "4.71 332 11 62 80 1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "5.34 314 45 50 44 1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "5.99 314 16 47 17 1"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Configl)
        Me.TabPage2.Controls.Add(Me.lengthT)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(186, 223)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Lengths"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label11)
        Me.TabPage3.Controls.Add(Me.Label8)
        Me.TabPage3.Controls.Add(Me.servoMap)
        Me.TabPage3.Controls.Add(Me.actValueT)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(179, 223)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Servo Mapping"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 224)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(75, 13)
        Me.Label11.TabIndex = 38
        Me.Label11.Text = "Actual Values:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 3)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(135, 13)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "Axis, Min Angle, Max Angle"
        '
        'servoMap
        '
        Me.servoMap.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.servoMap.Location = New System.Drawing.Point(6, 19)
        Me.servoMap.Multiline = True
        Me.servoMap.Name = "servoMap"
        Me.servoMap.Size = New System.Drawing.Size(166, 198)
        Me.servoMap.TabIndex = 36
        Me.servoMap.Text = "0 900 2101 " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "1 900 2100" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2 900 2100" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3 900 2100" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "4 900 2100"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox3.Controls.Add(Me.selectB)
        Me.GroupBox3.Controls.Add(Me.addB)
        Me.GroupBox3.Controls.Add(Me.CheckBox1)
        Me.GroupBox3.Controls.Add(Me.clearB)
        Me.GroupBox3.Controls.Add(Me.restartB)
        Me.GroupBox3.Controls.Add(Me.pauseB)
        Me.GroupBox3.Controls.Add(Me.loopB)
        Me.GroupBox3.Controls.Add(Me.playB)
        Me.GroupBox3.Controls.Add(Me.timePanel)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 295)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(798, 237)
        Me.GroupBox3.TabIndex = 35
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Frames"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(643, 199)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 36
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
        'selectB
        '
        Me.selectB.Location = New System.Drawing.Point(515, 17)
        Me.selectB.Name = "selectB"
        Me.selectB.Size = New System.Drawing.Size(56, 23)
        Me.selectB.TabIndex = 52
        Me.selectB.Text = "Select"
        Me.selectB.UseVisualStyleBackColor = True
        '
        'addB
        '
        Me.addB.Location = New System.Drawing.Point(453, 17)
        Me.addB.Name = "addB"
        Me.addB.Size = New System.Drawing.Size(56, 23)
        Me.addB.TabIndex = 51
        Me.addB.Text = "Add"
        Me.addB.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(219, 23)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(140, 17)
        Me.CheckBox1.TabIndex = 50
        Me.CheckBox1.Text = "Finish with servos at idle"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'clearB
        '
        Me.clearB.Location = New System.Drawing.Point(577, 17)
        Me.clearB.Name = "clearB"
        Me.clearB.Size = New System.Drawing.Size(56, 23)
        Me.clearB.TabIndex = 46
        Me.clearB.Text = "Clear"
        Me.clearB.UseVisualStyleBackColor = True
        '
        'restartB
        '
        Me.restartB.Location = New System.Drawing.Point(157, 19)
        Me.restartB.Name = "restartB"
        Me.restartB.Size = New System.Drawing.Size(56, 23)
        Me.restartB.TabIndex = 45
        Me.restartB.Text = "Restart"
        Me.restartB.UseVisualStyleBackColor = True
        '
        'pauseB
        '
        Me.pauseB.Location = New System.Drawing.Point(50, 19)
        Me.pauseB.Name = "pauseB"
        Me.pauseB.Size = New System.Drawing.Size(48, 23)
        Me.pauseB.TabIndex = 44
        Me.pauseB.Text = "Pause"
        Me.pauseB.UseVisualStyleBackColor = True
        '
        'loopB
        '
        Me.loopB.Location = New System.Drawing.Point(104, 19)
        Me.loopB.Name = "loopB"
        Me.loopB.Size = New System.Drawing.Size(48, 23)
        Me.loopB.TabIndex = 43
        Me.loopB.Text = "Loop"
        Me.loopB.UseVisualStyleBackColor = True
        '
        'playB
        '
        Me.playB.Location = New System.Drawing.Point(6, 19)
        Me.playB.Name = "playB"
        Me.playB.Size = New System.Drawing.Size(38, 23)
        Me.playB.TabIndex = 42
        Me.playB.Text = "Play"
        Me.playB.UseVisualStyleBackColor = True
        '
        'UIarm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(806, 533)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Control)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UIarm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Arm Controller"
        Me.Control.ResumeLayout(False)
        Me.Control.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.lengthsT.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents actValueT As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Configl As System.Windows.Forms.Label
    Friend WithEvents lengthT As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents timePanel As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Control As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lengthsT As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents framel As System.Windows.Forms.Label
    Friend WithEvents framesT As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents gripB As System.Windows.Forms.HScrollBar
    Friend WithEvents baseB As System.Windows.Forms.HScrollBar
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents servoMap As System.Windows.Forms.TextBox
    Friend WithEvents Update As System.Windows.Forms.CheckBox
    Friend WithEvents clearB As System.Windows.Forms.Button
    Friend WithEvents restartB As System.Windows.Forms.Button
    Friend WithEvents pauseB As System.Windows.Forms.Button
    Friend WithEvents loopB As System.Windows.Forms.Button
    Friend WithEvents playB As System.Windows.Forms.Button
    Friend WithEvents conStat As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents nameT As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents selectB As System.Windows.Forms.Button
    Friend WithEvents addB As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
