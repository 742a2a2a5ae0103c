<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class autotestFC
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
        Me.runB = New System.Windows.Forms.Button()
        Me.namet = New System.Windows.Forms.TextBox()
        Me.delete = New System.Windows.Forms.Button()
        Me.testType = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.viewFB = New System.Windows.Forms.Button()
        Me.sendFB = New System.Windows.Forms.Button()
        Me.loadB = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.fileCmdT = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.stopUIB = New System.Windows.Forms.Button()
        Me.recordUIB = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.selectB = New System.Windows.Forms.Button()
        Me.testB = New System.Windows.Forms.CheckedListBox()
        Me.statusT = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.updateB = New System.Windows.Forms.Button()
        Me.saveAll = New System.Windows.Forms.CheckBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.StopB = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.testType.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'runB
        '
        Me.runB.Location = New System.Drawing.Point(269, 217)
        Me.runB.Name = "runB"
        Me.runB.Size = New System.Drawing.Size(70, 23)
        Me.runB.TabIndex = 2
        Me.runB.Text = "Test"
        Me.runB.UseVisualStyleBackColor = True
        '
        'namet
        '
        Me.namet.Location = New System.Drawing.Point(93, 92)
        Me.namet.Name = "namet"
        Me.namet.Size = New System.Drawing.Size(110, 20)
        Me.namet.TabIndex = 6
        '
        'delete
        '
        Me.delete.Location = New System.Drawing.Point(269, 246)
        Me.delete.Name = "delete"
        Me.delete.Size = New System.Drawing.Size(70, 23)
        Me.delete.TabIndex = 7
        Me.delete.Text = "Delete Selected"
        Me.delete.UseVisualStyleBackColor = True
        '
        'testType
        '
        Me.testType.Controls.Add(Me.TabPage1)
        Me.testType.Controls.Add(Me.TabPage2)
        Me.testType.Controls.Add(Me.TabPage3)
        Me.testType.Location = New System.Drawing.Point(17, 41)
        Me.testType.Name = "testType"
        Me.testType.SelectedIndex = 0
        Me.testType.Size = New System.Drawing.Size(429, 166)
        Me.testType.TabIndex = 12
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.viewFB)
        Me.TabPage1.Controls.Add(Me.sendFB)
        Me.TabPage1.Controls.Add(Me.loadB)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.fileCmdT)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(421, 140)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Files"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'viewFB
        '
        Me.viewFB.Location = New System.Drawing.Point(6, 87)
        Me.viewFB.Name = "viewFB"
        Me.viewFB.Size = New System.Drawing.Size(75, 23)
        Me.viewFB.TabIndex = 19
        Me.viewFB.Text = "View Files"
        Me.viewFB.UseVisualStyleBackColor = True
        '
        'sendFB
        '
        Me.sendFB.Enabled = False
        Me.sendFB.Location = New System.Drawing.Point(303, 53)
        Me.sendFB.Name = "sendFB"
        Me.sendFB.Size = New System.Drawing.Size(104, 23)
        Me.sendFB.TabIndex = 18
        Me.sendFB.Text = "Send"
        Me.sendFB.UseVisualStyleBackColor = True
        '
        'loadB
        '
        Me.loadB.AutoSize = True
        Me.loadB.Location = New System.Drawing.Point(6, 6)
        Me.loadB.Name = "loadB"
        Me.loadB.Size = New System.Drawing.Size(87, 17)
        Me.loadB.TabIndex = 16
        Me.loadB.Text = "Load Device"
        Me.loadB.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 39)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Cmd for test:"
        '
        'fileCmdT
        '
        Me.fileCmdT.Enabled = False
        Me.fileCmdT.Location = New System.Drawing.Point(28, 55)
        Me.fileCmdT.Name = "fileCmdT"
        Me.fileCmdT.Size = New System.Drawing.Size(177, 20)
        Me.fileCmdT.TabIndex = 10
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.stopUIB)
        Me.TabPage2.Controls.Add(Me.recordUIB)
        Me.TabPage2.Controls.Add(Me.namet)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(421, 140)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "UI"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Add a New Test"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 95)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Test Name:"
        '
        'stopUIB
        '
        Me.stopUIB.Location = New System.Drawing.Point(128, 118)
        Me.stopUIB.Name = "stopUIB"
        Me.stopUIB.Size = New System.Drawing.Size(75, 23)
        Me.stopUIB.TabIndex = 1
        Me.stopUIB.Text = "Stop+Finish"
        Me.stopUIB.UseVisualStyleBackColor = True
        '
        'recordUIB
        '
        Me.recordUIB.Location = New System.Drawing.Point(28, 118)
        Me.recordUIB.Name = "recordUIB"
        Me.recordUIB.Size = New System.Drawing.Size(75, 23)
        Me.recordUIB.TabIndex = 0
        Me.recordUIB.Text = "Record"
        Me.recordUIB.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(421, 140)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Cycle"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 217)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "List of Tests:"
        '
        'selectB
        '
        Me.selectB.Location = New System.Drawing.Point(269, 275)
        Me.selectB.Name = "selectB"
        Me.selectB.Size = New System.Drawing.Size(70, 23)
        Me.selectB.TabIndex = 13
        Me.selectB.Text = "Select All/None"
        Me.selectB.UseVisualStyleBackColor = True
        '
        'testB
        '
        Me.testB.FormattingEnabled = True
        Me.testB.Location = New System.Drawing.Point(17, 236)
        Me.testB.Name = "testB"
        Me.testB.Size = New System.Drawing.Size(246, 409)
        Me.testB.TabIndex = 14
        '
        'statusT
        '
        Me.statusT.Location = New System.Drawing.Point(64, 6)
        Me.statusT.Name = "statusT"
        Me.statusT.Size = New System.Drawing.Size(329, 20)
        Me.statusT.TabIndex = 16
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(18, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Status:"
        '
        'updateB
        '
        Me.updateB.Enabled = False
        Me.updateB.Location = New System.Drawing.Point(342, 396)
        Me.updateB.Name = "updateB"
        Me.updateB.Size = New System.Drawing.Size(104, 23)
        Me.updateB.TabIndex = 17
        Me.updateB.Text = "Update Response"
        Me.updateB.UseVisualStyleBackColor = True
        '
        'saveAll
        '
        Me.saveAll.AutoSize = True
        Me.saveAll.Enabled = False
        Me.saveAll.Location = New System.Drawing.Point(272, 396)
        Me.saveAll.Name = "saveAll"
        Me.saveAll.Size = New System.Drawing.Size(65, 17)
        Me.saveAll.TabIndex = 18
        Me.saveAll.Text = "Save All"
        Me.saveAll.UseVisualStyleBackColor = True
        '
        'TextBox5
        '
        Me.TextBox5.Enabled = False
        Me.TextBox5.Location = New System.Drawing.Point(269, 370)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(177, 20)
        Me.TextBox5.TabIndex = 19
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(269, 354)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(86, 13)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Actual response:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(269, 315)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(82, 13)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Good response:"
        '
        'TextBox6
        '
        Me.TextBox6.Enabled = False
        Me.TextBox6.Location = New System.Drawing.Point(269, 331)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(177, 20)
        Me.TextBox6.TabIndex = 16
        '
        'StopB
        '
        Me.StopB.Location = New System.Drawing.Point(345, 217)
        Me.StopB.Name = "StopB"
        Me.StopB.Size = New System.Drawing.Size(104, 23)
        Me.StopB.TabIndex = 20
        Me.StopB.Text = "Stop"
        Me.StopB.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(293, 29)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "*Log is on clipboard"
        '
        'autotestFC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(452, 654)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.StopB)
        Me.Controls.Add(Me.updateB)
        Me.Controls.Add(Me.saveAll)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.statusT)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBox6)
        Me.Controls.Add(Me.testB)
        Me.Controls.Add(Me.selectB)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.testType)
        Me.Controls.Add(Me.delete)
        Me.Controls.Add(Me.runB)
        Me.Name = "autotestFC"
        Me.Text = "autotest"
        Me.testType.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents runB As System.Windows.Forms.Button
    Friend WithEvents namet As System.Windows.Forms.TextBox
    Friend WithEvents delete As System.Windows.Forms.Button
    Friend WithEvents testType As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents stopUIB As System.Windows.Forms.Button
    Friend WithEvents recordUIB As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents selectB As System.Windows.Forms.Button
    Friend WithEvents testB As System.Windows.Forms.CheckedListBox
    Friend WithEvents fileCmdT As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents statusT As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents loadB As System.Windows.Forms.CheckBox
    Friend WithEvents updateB As System.Windows.Forms.Button
    Friend WithEvents saveAll As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents viewFB As System.Windows.Forms.Button
    Friend WithEvents sendFB As System.Windows.Forms.Button
    Friend WithEvents StopB As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
