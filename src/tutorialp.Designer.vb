<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class tutorialp
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.doB = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.reas = New System.Windows.Forms.Label()
        Me.blockp = New System.Windows.Forms.Panel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.showme = New System.Windows.Forms.Button()
        Me.moreB = New System.Windows.Forms.Button()
        Me.msg = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'doB
        '
        Me.doB.Location = New System.Drawing.Point(104, 281)
        Me.doB.Name = "doB"
        Me.doB.Size = New System.Drawing.Size(75, 23)
        Me.doB.TabIndex = 19
        Me.doB.Text = "Do it for me"
        Me.doB.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 229)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Hint:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 118)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Model:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Tutorial"
        '
        'reas
        '
        Me.reas.Location = New System.Drawing.Point(20, 247)
        Me.reas.Name = "reas"
        Me.reas.Size = New System.Drawing.Size(257, 31)
        Me.reas.TabIndex = 15
        Me.reas.Text = "Label1"
        '
        'blockp
        '
        Me.blockp.Location = New System.Drawing.Point(11, 134)
        Me.blockp.Name = "blockp"
        Me.blockp.Size = New System.Drawing.Size(266, 91)
        Me.blockp.TabIndex = 14
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'showme
        '
        Me.showme.Location = New System.Drawing.Point(23, 281)
        Me.showme.Name = "showme"
        Me.showme.Size = New System.Drawing.Size(75, 23)
        Me.showme.TabIndex = 13
        Me.showme.Text = "Show Me"
        Me.showme.UseVisualStyleBackColor = True
        '
        'moreB
        '
        Me.moreB.Location = New System.Drawing.Point(185, 281)
        Me.moreB.Name = "moreB"
        Me.moreB.Size = New System.Drawing.Size(94, 23)
        Me.moreB.TabIndex = 12
        Me.moreB.Text = "More tutorials"
        Me.moreB.UseVisualStyleBackColor = True
        '
        'msg
        '
        Me.msg.Location = New System.Drawing.Point(17, 16)
        Me.msg.Name = "msg"
        Me.msg.Size = New System.Drawing.Size(260, 91)
        Me.msg.TabIndex = 20
        Me.msg.Text = "Instructions:"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(255, -1)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(22, 22)
        Me.Button1.TabIndex = 21
        Me.Button1.Text = "X"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'tutorialp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.msg)
        Me.Controls.Add(Me.doB)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.reas)
        Me.Controls.Add(Me.blockp)
        Me.Controls.Add(Me.showme)
        Me.Controls.Add(Me.moreB)
        Me.Name = "tutorialp"
        Me.Size = New System.Drawing.Size(280, 310)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents doB As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents reas As System.Windows.Forms.Label
    Friend WithEvents blockp As System.Windows.Forms.Panel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents showme As System.Windows.Forms.Button
    Friend WithEvents moreB As System.Windows.Forms.Button
    Friend WithEvents msg As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button

End Class
