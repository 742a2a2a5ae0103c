<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Welcome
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
        Me.manual = New System.Windows.Forms.LinkLabel
        Me.guide = New System.Windows.Forms.LinkLabel
        Me.register = New System.Windows.Forms.LinkLabel
        Me.dontshowB = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.LinkLabel12 = New System.Windows.Forms.LinkLabel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.platC = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.addb = New System.Windows.Forms.Button
        Me.model = New System.Windows.Forms.ComboBox
        Me.typeL = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.recentG = New System.Windows.Forms.GroupBox
        Me.LinkLabel13 = New System.Windows.Forms.LinkLabel
        Me.Label2 = New System.Windows.Forms.Label
        Me.OkB = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.recentG.SuspendLayout()
        Me.SuspendLayout()
        '
        'manual
        '
        Me.manual.AutoSize = True
        Me.manual.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.manual.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.manual.Location = New System.Drawing.Point(20, 54)
        Me.manual.Margin = New System.Windows.Forms.Padding(0)
        Me.manual.Name = "manual"
        Me.manual.Size = New System.Drawing.Size(29, 13)
        Me.manual.TabIndex = 14
        Me.manual.TabStop = True
        Me.manual.Tag = "Help"
        Me.manual.Text = "Help"
        '
        'guide
        '
        Me.guide.AutoSize = True
        Me.guide.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.guide.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.guide.Location = New System.Drawing.Point(81, 54)
        Me.guide.Margin = New System.Windows.Forms.Padding(0)
        Me.guide.Name = "guide"
        Me.guide.Size = New System.Drawing.Size(109, 13)
        Me.guide.TabIndex = 17
        Me.guide.TabStop = True
        Me.guide.Tag = "Guide"
        Me.guide.Text = "Getting Started Guide"
        '
        'register
        '
        Me.register.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.register.AutoSize = True
        Me.register.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.register.Location = New System.Drawing.Point(-128, 116)
        Me.register.Margin = New System.Windows.Forms.Padding(0)
        Me.register.Name = "register"
        Me.register.Size = New System.Drawing.Size(70, 13)
        Me.register.TabIndex = 19
        Me.register.TabStop = True
        Me.register.Tag = "Register"
        Me.register.Text = "Register here"
        '
        'dontshowB
        '
        Me.dontshowB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dontshowB.AutoSize = True
        Me.dontshowB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dontshowB.Location = New System.Drawing.Point(6, 29)
        Me.dontshowB.Name = "dontshowB"
        Me.dontshowB.Size = New System.Drawing.Size(94, 17)
        Me.dontshowB.TabIndex = 20
        Me.dontshowB.Text = "Skip at startup"
        Me.dontshowB.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LinkLabel12)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 70)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(293, 176)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "TBot"
        '
        'LinkLabel12
        '
        Me.LinkLabel12.AutoSize = True
        Me.LinkLabel12.Location = New System.Drawing.Point(135, 16)
        Me.LinkLabel12.Name = "LinkLabel12"
        Me.LinkLabel12.Size = New System.Drawing.Size(29, 13)
        Me.LinkLabel12.TabIndex = 35
        Me.LinkLabel12.TabStop = True
        Me.LinkLabel12.Text = "New"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(6, 19)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(123, 119)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'platC
        '
        Me.platC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.platC.FormattingEnabled = True
        Me.platC.Items.AddRange(New Object() {"Arduino"})
        Me.platC.Location = New System.Drawing.Point(102, 24)
        Me.platC.Name = "platC"
        Me.platC.Size = New System.Drawing.Size(121, 21)
        Me.platC.TabIndex = 29
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 13)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "Device"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.addb)
        Me.GroupBox4.Controls.Add(Me.model)
        Me.GroupBox4.Controls.Add(Me.typeL)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.platC)
        Me.GroupBox4.Location = New System.Drawing.Point(11, 426)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(293, 164)
        Me.GroupBox4.TabIndex = 25
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Custom Configuration"
        '
        'addb
        '
        Me.addb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.addb.Location = New System.Drawing.Point(127, 116)
        Me.addb.Name = "addb"
        Me.addb.Size = New System.Drawing.Size(96, 20)
        Me.addb.TabIndex = 35
        Me.addb.Tag = ""
        Me.addb.Text = "Add to Above"
        Me.addb.UseVisualStyleBackColor = True
        '
        'model
        '
        Me.model.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.model.FormattingEnabled = True
        Me.model.Items.AddRange(New Object() {"Arduino"})
        Me.model.Location = New System.Drawing.Point(102, 78)
        Me.model.Name = "model"
        Me.model.Size = New System.Drawing.Size(121, 21)
        Me.model.TabIndex = 34
        '
        'typeL
        '
        Me.typeL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.typeL.FormattingEnabled = True
        Me.typeL.Items.AddRange(New Object() {"Arduino"})
        Me.typeL.Location = New System.Drawing.Point(102, 51)
        Me.typeL.Name = "typeL"
        Me.typeL.Size = New System.Drawing.Size(121, 21)
        Me.typeL.TabIndex = 33
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 81)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "Mode"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 13)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Type"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.OkB)
        Me.GroupBox5.Controls.Add(Me.register)
        Me.GroupBox5.Controls.Add(Me.dontshowB)
        Me.GroupBox5.Location = New System.Drawing.Point(609, 426)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(293, 164)
        Me.GroupBox5.TabIndex = 29
        Me.GroupBox5.TabStop = False
        '
        'recentG
        '
        Me.recentG.Controls.Add(Me.LinkLabel13)
        Me.recentG.Location = New System.Drawing.Point(310, 426)
        Me.recentG.Name = "recentG"
        Me.recentG.Size = New System.Drawing.Size(293, 164)
        Me.recentG.TabIndex = 30
        Me.recentG.TabStop = False
        Me.recentG.Text = "Recent Files"
        '
        'LinkLabel13
        '
        Me.LinkLabel13.AutoSize = True
        Me.LinkLabel13.Location = New System.Drawing.Point(6, 24)
        Me.LinkLabel13.Name = "LinkLabel13"
        Me.LinkLabel13.Size = New System.Drawing.Size(60, 13)
        Me.LinkLabel13.TabIndex = 7
        Me.LinkLabel13.TabStop = True
        Me.LinkLabel13.Text = "Line Follow"
        Me.LinkLabel13.Visible = False
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(698, 35)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Welcome to the 12Blocks Start Screen!  Choose an activity for your device.  If y" & _
            "our device isn't listed, create it with the custom configuration panel.  File>Ne" & _
            "w takes you back to this screen."
        '
        'OkB
        '
        Me.OkB.Location = New System.Drawing.Point(6, 135)
        Me.OkB.Name = "OkB"
        Me.OkB.Size = New System.Drawing.Size(75, 23)
        Me.OkB.TabIndex = 31
        Me.OkB.Text = "Close"
        Me.OkB.UseVisualStyleBackColor = True
        '
        'Welcome
        '
        Me.AcceptButton = Me.OkB
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.OkB
        Me.ClientSize = New System.Drawing.Size(910, 594)
        Me.Controls.Add(Me.guide)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.manual)
        Me.Controls.Add(Me.recentG)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Welcome"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select an Activity"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.recentG.ResumeLayout(False)
        Me.recentG.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents manual As System.Windows.Forms.LinkLabel
    Friend WithEvents register As System.Windows.Forms.LinkLabel
    Friend WithEvents dontshowB As System.Windows.Forms.CheckBox
    Friend WithEvents guide As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents platC As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel12 As System.Windows.Forms.LinkLabel
    Friend WithEvents model As System.Windows.Forms.ComboBox
    Friend WithEvents typeL As System.Windows.Forms.ComboBox
    Friend WithEvents recentG As System.Windows.Forms.GroupBox
    Friend WithEvents LinkLabel13 As System.Windows.Forms.LinkLabel
    Friend WithEvents addb As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OkB As System.Windows.Forms.Button
End Class
