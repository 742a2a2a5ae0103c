<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uiSync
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
        Me.eventT = New System.Windows.Forms.TextBox()
        Me.recb = New System.Windows.Forms.Button()
        Me.stopb = New System.Windows.Forms.Button()
        Me.clearb = New System.Windows.Forms.Button()
        Me.keymT = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.timeT = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(422, 432)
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
        'eventT
        '
        Me.eventT.Location = New System.Drawing.Point(333, 76)
        Me.eventT.Multiline = True
        Me.eventT.Name = "eventT"
        Me.eventT.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.eventT.Size = New System.Drawing.Size(235, 350)
        Me.eventT.TabIndex = 1
        '
        'recb
        '
        Me.recb.Location = New System.Drawing.Point(252, 76)
        Me.recb.Name = "recb"
        Me.recb.Size = New System.Drawing.Size(75, 23)
        Me.recb.TabIndex = 2
        Me.recb.Text = "Record"
        Me.recb.UseVisualStyleBackColor = True
        '
        'stopb
        '
        Me.stopb.Location = New System.Drawing.Point(252, 105)
        Me.stopb.Name = "stopb"
        Me.stopb.Size = New System.Drawing.Size(75, 23)
        Me.stopb.TabIndex = 3
        Me.stopb.Text = "Stop"
        Me.stopb.UseVisualStyleBackColor = True
        '
        'clearb
        '
        Me.clearb.Location = New System.Drawing.Point(252, 134)
        Me.clearb.Name = "clearb"
        Me.clearb.Size = New System.Drawing.Size(75, 23)
        Me.clearb.TabIndex = 5
        Me.clearb.Text = "Clear"
        Me.clearb.UseVisualStyleBackColor = True
        '
        'keymT
        '
        Me.keymT.Location = New System.Drawing.Point(32, 76)
        Me.keymT.Multiline = True
        Me.keymT.Name = "keymT"
        Me.keymT.ReadOnly = True
        Me.keymT.Size = New System.Drawing.Size(214, 350)
        Me.keymT.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(31, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(537, 32)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "To synchronize tasks with time, click the record button and then press the keys a" & _
    "ssigned to a task"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(29, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Key assignment:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(330, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Events:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(252, 234)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Time:"
        '
        'timeT
        '
        Me.timeT.Location = New System.Drawing.Point(252, 250)
        Me.timeT.Name = "timeT"
        Me.timeT.ReadOnly = True
        Me.timeT.Size = New System.Drawing.Size(75, 20)
        Me.timeT.TabIndex = 11
        '
        'uiSync
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(580, 473)
        Me.Controls.Add(Me.timeT)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.keymT)
        Me.Controls.Add(Me.clearb)
        Me.Controls.Add(Me.stopb)
        Me.Controls.Add(Me.recb)
        Me.Controls.Add(Me.eventT)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "uiSync"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Action Wizard"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents eventT As TextBox
    Friend WithEvents recb As Button
    Friend WithEvents stopb As Button
    Friend WithEvents clearb As Button
    Friend WithEvents keymT As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents timeT As TextBox
End Class
