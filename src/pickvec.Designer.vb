<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pickVec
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.filen = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.browseB = New System.Windows.Forms.Button()
        Me.removeB = New System.Windows.Forms.Button()
        Me.clearB = New System.Windows.Forms.Button()
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.noDraw = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(288, 342)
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
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Your vector's file:"
        '
        'filen
        '
        Me.filen.Location = New System.Drawing.Point(119, 16)
        Me.filen.Name = "filen"
        Me.filen.Size = New System.Drawing.Size(89, 20)
        Me.filen.TabIndex = 20
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(238, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Edit your vector drawing by clicking on the image"
        '
        'browseB
        '
        Me.browseB.Location = New System.Drawing.Point(214, 13)
        Me.browseB.Name = "browseB"
        Me.browseB.Size = New System.Drawing.Size(77, 24)
        Me.browseB.TabIndex = 6
        Me.browseB.Text = "Browse"
        Me.browseB.UseVisualStyleBackColor = True
        '
        'removeB
        '
        Me.removeB.Location = New System.Drawing.Point(26, 85)
        Me.removeB.Name = "removeB"
        Me.removeB.Size = New System.Drawing.Size(107, 24)
        Me.removeB.TabIndex = 9
        Me.removeB.Text = "Remove last point"
        Me.removeB.UseVisualStyleBackColor = True
        '
        'clearB
        '
        Me.clearB.Location = New System.Drawing.Point(26, 55)
        Me.clearB.Name = "clearB"
        Me.clearB.Size = New System.Drawing.Size(107, 24)
        Me.clearB.TabIndex = 10
        Me.clearB.Text = "Clear"
        Me.clearB.UseVisualStyleBackColor = True
        '
        'pic
        '
        Me.pic.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pic.BackColor = System.Drawing.Color.White
        Me.pic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pic.Location = New System.Drawing.Point(161, 55)
        Me.pic.Name = "pic"
        Me.pic.Size = New System.Drawing.Size(270, 263)
        Me.pic.TabIndex = 11
        Me.pic.TabStop = False
        '
        'noDraw
        '
        Me.noDraw.AutoSize = True
        Me.noDraw.Location = New System.Drawing.Point(26, 115)
        Me.noDraw.Name = "noDraw"
        Me.noDraw.Size = New System.Drawing.Size(130, 17)
        Me.noDraw.TabIndex = 15
        Me.noDraw.Text = "Move without drawing"
        Me.noDraw.UseVisualStyleBackColor = True
        '
        'pickVec
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(446, 383)
        Me.Controls.Add(Me.noDraw)
        Me.Controls.Add(Me.pic)
        Me.Controls.Add(Me.clearB)
        Me.Controls.Add(Me.removeB)
        Me.Controls.Add(Me.browseB)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.filen)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "pickVec"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Vector Drawing"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents filen As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents browseB As System.Windows.Forms.Button
    Friend WithEvents removeB As System.Windows.Forms.Button
    Friend WithEvents clearB As System.Windows.Forms.Button
    Friend WithEvents pic As System.Windows.Forms.PictureBox
    Friend WithEvents noDraw As System.Windows.Forms.CheckBox

End Class
