<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class editcomment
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
        Me.tabs = New System.Windows.Forms.TabControl()
        Me.generalT = New System.Windows.Forms.TabPage()
        Me.textb = New System.Windows.Forms.TextBox()
        Me.schematicT = New System.Windows.Forms.TabPage()
        Me.scaption = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtb = New System.Windows.Forms.TextBox()
        Me.charB = New System.Windows.Forms.PictureBox()
        Me.photosT = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.icaption = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.addB = New System.Windows.Forms.Button()
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.tabs.SuspendLayout()
        Me.generalT.SuspendLayout()
        Me.schematicT.SuspendLayout()
        CType(Me.charB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.photosT.SuspendLayout()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabs
        '
        Me.tabs.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.tabs.Controls.Add(Me.generalT)
        Me.tabs.Controls.Add(Me.schematicT)
        Me.tabs.Controls.Add(Me.photosT)
        Me.tabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabs.Location = New System.Drawing.Point(0, 0)
        Me.tabs.Name = "tabs"
        Me.tabs.SelectedIndex = 0
        Me.tabs.Size = New System.Drawing.Size(457, 280)
        Me.tabs.TabIndex = 9
        '
        'generalT
        '
        Me.generalT.Controls.Add(Me.textb)
        Me.generalT.Location = New System.Drawing.Point(4, 4)
        Me.generalT.Name = "generalT"
        Me.generalT.Padding = New System.Windows.Forms.Padding(3)
        Me.generalT.Size = New System.Drawing.Size(449, 254)
        Me.generalT.TabIndex = 0
        Me.generalT.Text = "Text"
        Me.generalT.UseVisualStyleBackColor = True
        '
        'textb
        '
        Me.textb.AcceptsReturn = True
        Me.textb.AcceptsTab = True
        Me.textb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.textb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.textb.Font = New System.Drawing.Font("Parallax2", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.textb.Location = New System.Drawing.Point(3, 3)
        Me.textb.Margin = New System.Windows.Forms.Padding(0)
        Me.textb.Multiline = True
        Me.textb.Name = "textb"
        Me.textb.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.textb.Size = New System.Drawing.Size(443, 248)
        Me.textb.TabIndex = 0
        '
        'schematicT
        '
        Me.schematicT.Controls.Add(Me.scaption)
        Me.schematicT.Controls.Add(Me.Label1)
        Me.schematicT.Controls.Add(Me.Label5)
        Me.schematicT.Controls.Add(Me.txtb)
        Me.schematicT.Controls.Add(Me.charB)
        Me.schematicT.Location = New System.Drawing.Point(4, 4)
        Me.schematicT.Name = "schematicT"
        Me.schematicT.Padding = New System.Windows.Forms.Padding(3)
        Me.schematicT.Size = New System.Drawing.Size(449, 254)
        Me.schematicT.TabIndex = 1
        Me.schematicT.Text = "Schematic"
        Me.schematicT.UseVisualStyleBackColor = True
        '
        'scaption
        '
        Me.scaption.Location = New System.Drawing.Point(55, 0)
        Me.scaption.Name = "scaption"
        Me.scaption.Size = New System.Drawing.Size(430, 20)
        Me.scaption.TabIndex = 11
        Me.scaption.Text = "My Schematic"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Caption:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 23)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(364, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Drag these symbols to create a schematic then use arrow keys to draw lines"
        '
        'txtb
        '
        Me.txtb.AcceptsReturn = True
        Me.txtb.AcceptsTab = True
        Me.txtb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtb.CausesValidation = False
        Me.txtb.Font = New System.Drawing.Font("Parallax2", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtb.Location = New System.Drawing.Point(3, 39)
        Me.txtb.Multiline = True
        Me.txtb.Name = "txtb"
        Me.txtb.Size = New System.Drawing.Size(440, 212)
        Me.txtb.TabIndex = 7
        Me.txtb.WordWrap = False
        '
        'charB
        '
        Me.charB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.charB.Location = New System.Drawing.Point(4, 39)
        Me.charB.Name = "charB"
        Me.charB.Size = New System.Drawing.Size(442, 212)
        Me.charB.TabIndex = 9
        Me.charB.TabStop = False
        '
        'photosT
        '
        Me.photosT.Controls.Add(Me.Label3)
        Me.photosT.Controls.Add(Me.icaption)
        Me.photosT.Controls.Add(Me.Label2)
        Me.photosT.Controls.Add(Me.addB)
        Me.photosT.Controls.Add(Me.pic)
        Me.photosT.Location = New System.Drawing.Point(4, 4)
        Me.photosT.Name = "photosT"
        Me.photosT.Padding = New System.Windows.Forms.Padding(3)
        Me.photosT.Size = New System.Drawing.Size(449, 254)
        Me.photosT.TabIndex = 2
        Me.photosT.Text = "Image"
        Me.photosT.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Image:"
        '
        'icaption
        '
        Me.icaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.icaption.Location = New System.Drawing.Point(55, 0)
        Me.icaption.Name = "icaption"
        Me.icaption.Size = New System.Drawing.Size(378, 20)
        Me.icaption.TabIndex = 13
        Me.icaption.Text = "My Image"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Caption:"
        '
        'addB
        '
        Me.addB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.addB.Location = New System.Drawing.Point(55, 26)
        Me.addB.MinimumSize = New System.Drawing.Size(55, 26)
        Me.addB.Name = "addB"
        Me.addB.Size = New System.Drawing.Size(154, 26)
        Me.addB.TabIndex = 1
        Me.addB.Text = "Load"
        Me.addB.UseVisualStyleBackColor = True
        '
        'pic
        '
        Me.pic.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pic.Location = New System.Drawing.Point(57, 58)
        Me.pic.Name = "pic"
        Me.pic.Size = New System.Drawing.Size(374, 184)
        Me.pic.TabIndex = 0
        Me.pic.TabStop = False
        '
        'editcomment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.tabs)
        Me.Name = "editcomment"
        Me.Size = New System.Drawing.Size(457, 280)
        Me.tabs.ResumeLayout(False)
        Me.generalT.ResumeLayout(False)
        Me.generalT.PerformLayout()
        Me.schematicT.ResumeLayout(False)
        Me.schematicT.PerformLayout()
        CType(Me.charB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.photosT.ResumeLayout(False)
        Me.photosT.PerformLayout()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabs As System.Windows.Forms.TabControl
    Friend WithEvents generalT As System.Windows.Forms.TabPage
    Friend WithEvents textb As System.Windows.Forms.TextBox
    Friend WithEvents schematicT As System.Windows.Forms.TabPage
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtb As System.Windows.Forms.TextBox
    Friend WithEvents charB As System.Windows.Forms.PictureBox
    Friend WithEvents photosT As System.Windows.Forms.TabPage
    Friend WithEvents addB As System.Windows.Forms.Button
    Friend WithEvents pic As System.Windows.Forms.PictureBox
    Friend WithEvents scaption As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents icaption As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
