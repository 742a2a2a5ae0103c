<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class tutorials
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
        Me.tutChoose = New System.Windows.Forms.ListView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.loadB = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tutChoose
        '
        Me.tutChoose.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tutChoose.FullRowSelect = True
        Me.tutChoose.HideSelection = False
        Me.tutChoose.Location = New System.Drawing.Point(12, 41)
        Me.tutChoose.MultiSelect = False
        Me.tutChoose.Name = "tutChoose"
        Me.tutChoose.ShowItemToolTips = True
        Me.tutChoose.Size = New System.Drawing.Size(385, 212)
        Me.tutChoose.TabIndex = 67
        Me.tutChoose.UseCompatibleStateImageBehavior = False
        Me.tutChoose.View = System.Windows.Forms.View.Details
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(414, 29)
        Me.Label1.TabIndex = 68
        Me.Label1.Text = "Complete the following guided tutorials by selecting an exercise, clicking load, " & _
            "and then following the instructions at the bottom of the worksheet. "
        '
        'loadB
        '
        Me.loadB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.loadB.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.loadB.Location = New System.Drawing.Point(12, 259)
        Me.loadB.Name = "loadB"
        Me.loadB.Size = New System.Drawing.Size(75, 23)
        Me.loadB.TabIndex = 69
        Me.loadB.Text = "Load"
        Me.loadB.UseVisualStyleBackColor = True
        '
        'tutorials
        '
        Me.AcceptButton = Me.loadB
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.loadB
        Me.ClientSize = New System.Drawing.Size(449, 295)
        Me.Controls.Add(Me.loadB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tutChoose)
        Me.Name = "tutorials"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Guided Tutorials"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tutChoose As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents loadB As System.Windows.Forms.Button
End Class
