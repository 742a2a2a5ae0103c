<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class hardware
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
        Me.webll = New System.Windows.Forms.LinkLabel
        Me.helpll = New System.Windows.Forms.LinkLabel
        Me.devicell = New System.Windows.Forms.LinkLabel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.desc = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.nxtbox = New System.Windows.Forms.GroupBox
        Me.nxt4 = New System.Windows.Forms.ComboBox
        Me.nxt3 = New System.Windows.Forms.ComboBox
        Me.nxt1 = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.nxt2 = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button3 = New System.Windows.Forms.Button
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.pinb = New System.Windows.Forms.GroupBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.defaultL = New System.Windows.Forms.Button
        Me.devcfg = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.importll = New System.Windows.Forms.LinkLabel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.updhelp = New System.Windows.Forms.LinkLabel
        Me.dev_tab = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.ard_devL = New System.Windows.Forms.ListBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Label16 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Label15 = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.pic_devL = New System.Windows.Forms.ListBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.pro_devL = New System.Windows.Forms.ListBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.Label14 = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.ListBox2 = New System.Windows.Forms.ListBox
        Me.ListBox3 = New System.Windows.Forms.ListBox
        Me.GroupBox3.SuspendLayout()
        Me.nxtbox.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.pinb.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.dev_tab.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.SuspendLayout()
        '
        'webll
        '
        Me.webll.AutoSize = True
        Me.webll.Location = New System.Drawing.Point(8, 66)
        Me.webll.Name = "webll"
        Me.webll.Size = New System.Drawing.Size(46, 13)
        Me.webll.TabIndex = 16
        Me.webll.TabStop = True
        Me.webll.Text = "Website"
        '
        'helpll
        '
        Me.helpll.AutoSize = True
        Me.helpll.Location = New System.Drawing.Point(8, 84)
        Me.helpll.Name = "helpll"
        Me.helpll.Size = New System.Drawing.Size(87, 13)
        Me.helpll.TabIndex = 17
        Me.helpll.TabStop = True
        Me.helpll.Text = "Block Reference"
        '
        'devicell
        '
        Me.devicell.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.devicell.AutoSize = True
        Me.devicell.Location = New System.Drawing.Point(266, 276)
        Me.devicell.Name = "devicell"
        Me.devicell.Size = New System.Drawing.Size(73, 13)
        Me.devicell.TabIndex = 18
        Me.devicell.TabStop = True
        Me.devicell.Text = "device.xml file"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(139, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(155, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Learn more about the hardware"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(139, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(235, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Learn which blocks are supported by this device"
        '
        'desc
        '
        Me.desc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.desc.Location = New System.Drawing.Point(11, 19)
        Me.desc.Multiline = True
        Me.desc.Name = "desc"
        Me.desc.ReadOnly = True
        Me.desc.Size = New System.Drawing.Size(362, 44)
        Me.desc.TabIndex = 29
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.webll)
        Me.GroupBox3.Controls.Add(Me.helpll)
        Me.GroupBox3.Controls.Add(Me.desc)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 317)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(374, 107)
        Me.GroupBox3.TabIndex = 34
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Device Overview"
        '
        'nxtbox
        '
        Me.nxtbox.Controls.Add(Me.nxt4)
        Me.nxtbox.Controls.Add(Me.nxt3)
        Me.nxtbox.Controls.Add(Me.nxt1)
        Me.nxtbox.Controls.Add(Me.Label9)
        Me.nxtbox.Controls.Add(Me.Label8)
        Me.nxtbox.Controls.Add(Me.Label5)
        Me.nxtbox.Controls.Add(Me.nxt2)
        Me.nxtbox.Controls.Add(Me.Label1)
        Me.nxtbox.Location = New System.Drawing.Point(0, 139)
        Me.nxtbox.Name = "nxtbox"
        Me.nxtbox.Size = New System.Drawing.Size(358, 131)
        Me.nxtbox.TabIndex = 34
        Me.nxtbox.TabStop = False
        Me.nxtbox.Tag = "NXT.Mindstorm"
        Me.nxtbox.Text = "NXT Sensor Options"
        '
        'nxt4
        '
        Me.nxt4.BackColor = System.Drawing.SystemColors.Control
        Me.nxt4.FormattingEnabled = True
        Me.nxt4.Location = New System.Drawing.Point(91, 100)
        Me.nxt4.Name = "nxt4"
        Me.nxt4.Size = New System.Drawing.Size(259, 21)
        Me.nxt4.TabIndex = 38
        Me.nxt4.Tag = "3"
        '
        'nxt3
        '
        Me.nxt3.BackColor = System.Drawing.SystemColors.Control
        Me.nxt3.FormattingEnabled = True
        Me.nxt3.Location = New System.Drawing.Point(91, 73)
        Me.nxt3.Name = "nxt3"
        Me.nxt3.Size = New System.Drawing.Size(259, 21)
        Me.nxt3.TabIndex = 37
        Me.nxt3.Tag = "2"
        '
        'nxt1
        '
        Me.nxt1.BackColor = System.Drawing.SystemColors.Control
        Me.nxt1.FormattingEnabled = True
        Me.nxt1.Location = New System.Drawing.Point(91, 19)
        Me.nxt1.Name = "nxt1"
        Me.nxt1.Size = New System.Drawing.Size(259, 21)
        Me.nxt1.TabIndex = 36
        Me.nxt1.Tag = "0"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 103)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(52, 13)
        Me.Label9.TabIndex = 35
        Me.Label9.Text = "Sensor 4:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 76)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 13)
        Me.Label8.TabIndex = 34
        Me.Label8.Text = "Sensor 3:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 49)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(52, 13)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "Sensor 2:"
        '
        'nxt2
        '
        Me.nxt2.BackColor = System.Drawing.SystemColors.Control
        Me.nxt2.FormattingEnabled = True
        Me.nxt2.Location = New System.Drawing.Point(91, 46)
        Me.nxt2.Name = "nxt2"
        Me.nxt2.Size = New System.Drawing.Size(259, 21)
        Me.nxt2.TabIndex = 32
        Me.nxt2.Tag = "1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Sensor 1:"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(3, 212)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 51)
        Me.Button3.TabIndex = 28
        Me.Button3.Tag = "learn"
        Me.Button3.Text = "Update TBot firmware"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(603, 430)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 29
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
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'pinb
        '
        Me.pinb.Controls.Add(Me.Label11)
        Me.pinb.Controls.Add(Me.defaultL)
        Me.pinb.Controls.Add(Me.devicell)
        Me.pinb.Controls.Add(Me.devcfg)
        Me.pinb.Location = New System.Drawing.Point(390, 12)
        Me.pinb.Name = "pinb"
        Me.pinb.Size = New System.Drawing.Size(366, 299)
        Me.pinb.TabIndex = 34
        Me.pinb.TabStop = False
        Me.pinb.Tag = ""
        Me.pinb.Text = "Device configuration:"
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(119, 276)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(141, 13)
        Me.Label11.TabIndex = 35
        Me.Label11.Text = "Defaults are specified in the:"
        '
        'defaultL
        '
        Me.defaultL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.defaultL.Location = New System.Drawing.Point(3, 271)
        Me.defaultL.Name = "defaultL"
        Me.defaultL.Size = New System.Drawing.Size(110, 23)
        Me.defaultL.TabIndex = 29
        Me.defaultL.Tag = "learn"
        Me.defaultL.Text = "Reset to Defaults"
        Me.defaultL.UseVisualStyleBackColor = True
        '
        'devcfg
        '
        Me.devcfg.AcceptsReturn = True
        Me.devcfg.AcceptsTab = True
        Me.devcfg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.devcfg.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.devcfg.Location = New System.Drawing.Point(6, 19)
        Me.devcfg.Multiline = True
        Me.devcfg.Name = "devcfg"
        Me.devcfg.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.devcfg.Size = New System.Drawing.Size(354, 251)
        Me.devcfg.TabIndex = 30
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(140, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(172, 13)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "View log of block import messages "
        '
        'importll
        '
        Me.importll.AutoSize = True
        Me.importll.Location = New System.Drawing.Point(6, 16)
        Me.importll.Name = "importll"
        Me.importll.Size = New System.Drawing.Size(57, 13)
        Me.importll.TabIndex = 19
        Me.importll.TabStop = True
        Me.importll.Text = "Import Log"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.updhelp)
        Me.GroupBox1.Controls.Add(Me.importll)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(390, 317)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(366, 107)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Advanced"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(139, 62)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(115, 13)
        Me.Label4.TabIndex = 35
        Me.Label4.Text = "Update block help files"
        '
        'updhelp
        '
        Me.updhelp.AutoSize = True
        Me.updhelp.Location = New System.Drawing.Point(6, 62)
        Me.updhelp.Name = "updhelp"
        Me.updhelp.Size = New System.Drawing.Size(125, 13)
        Me.updhelp.TabIndex = 34
        Me.updhelp.TabStop = True
        Me.updhelp.Text = "Update Block Reference"
        '
        'dev_tab
        '
        Me.dev_tab.Controls.Add(Me.TabPage1)
        Me.dev_tab.Controls.Add(Me.TabPage2)
        Me.dev_tab.Controls.Add(Me.TabPage3)
        Me.dev_tab.Controls.Add(Me.TabPage4)
        Me.dev_tab.Controls.Add(Me.TabPage7)
        Me.dev_tab.Controls.Add(Me.TabPage5)
        Me.dev_tab.Controls.Add(Me.TabPage6)
        Me.dev_tab.Location = New System.Drawing.Point(12, 12)
        Me.dev_tab.Name = "dev_tab"
        Me.dev_tab.SelectedIndex = 0
        Me.dev_tab.Size = New System.Drawing.Size(372, 299)
        Me.dev_tab.TabIndex = 38
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.ard_devL)
        Me.TabPage1.Controls.Add(Me.Label17)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(364, 273)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Arduino"
        '
        'ard_devL
        '
        Me.ard_devL.BackColor = System.Drawing.SystemColors.Control
        Me.ard_devL.FormattingEnabled = True
        Me.ard_devL.Location = New System.Drawing.Point(84, 6)
        Me.ard_devL.Name = "ard_devL"
        Me.ard_devL.Size = New System.Drawing.Size(274, 264)
        Me.ard_devL.TabIndex = 39
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 4)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(75, 13)
        Me.Label17.TabIndex = 38
        Me.Label17.Text = "Select device:"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.Label16)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(364, 273)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Aseba"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(78, 58)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(139, 13)
        Me.Label16.TabIndex = 22
        Me.Label16.Text = "Nothing to configure, all set!"
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(364, 273)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "BS2"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(79, 62)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(139, 13)
        Me.Label15.TabIndex = 22
        Me.Label15.Text = "Nothing to configure, all set!"
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Controls.Add(Me.nxtbox)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(364, 273)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "NXT"
        '
        'TabPage7
        '
        Me.TabPage7.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage7.Controls.Add(Me.pic_devL)
        Me.TabPage7.Controls.Add(Me.Label13)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(364, 273)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "PICAXE"
        '
        'pic_devL
        '
        Me.pic_devL.BackColor = System.Drawing.SystemColors.Control
        Me.pic_devL.FormattingEnabled = True
        Me.pic_devL.Location = New System.Drawing.Point(84, 4)
        Me.pic_devL.Name = "pic_devL"
        Me.pic_devL.Size = New System.Drawing.Size(277, 264)
        Me.pic_devL.TabIndex = 40
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(3, 4)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(75, 13)
        Me.Label13.TabIndex = 38
        Me.Label13.Text = "Select device:"
        '
        'TabPage5
        '
        Me.TabPage5.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage5.Controls.Add(Me.pro_devL)
        Me.TabPage5.Controls.Add(Me.Label10)
        Me.TabPage5.Controls.Add(Me.Button3)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(364, 273)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Propeller"
        '
        'pro_devL
        '
        Me.pro_devL.BackColor = System.Drawing.SystemColors.Control
        Me.pro_devL.FormattingEnabled = True
        Me.pro_devL.Location = New System.Drawing.Point(84, 4)
        Me.pro_devL.Name = "pro_devL"
        Me.pro_devL.Size = New System.Drawing.Size(265, 264)
        Me.pro_devL.TabIndex = 40
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 4)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(75, 13)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "Select device:"
        '
        'TabPage6
        '
        Me.TabPage6.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage6.Controls.Add(Me.Label14)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(364, 273)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "RPi"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(25, 26)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(139, 13)
        Me.Label14.TabIndex = 21
        Me.Label14.Text = "Nothing to configure, all set!"
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(9, 19)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(542, 147)
        Me.ListBox1.TabIndex = 33
        '
        'ListBox2
        '
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.Location = New System.Drawing.Point(9, 19)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(542, 147)
        Me.ListBox2.TabIndex = 33
        '
        'ListBox3
        '
        Me.ListBox3.FormattingEnabled = True
        Me.ListBox3.Location = New System.Drawing.Point(9, 19)
        Me.ListBox3.Name = "ListBox3"
        Me.ListBox3.Size = New System.Drawing.Size(542, 147)
        Me.ListBox3.TabIndex = 33
        '
        'hardware
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(761, 471)
        Me.Controls.Add(Me.dev_tab)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.pinb)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.GroupBox3)
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "hardware"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Device Manager"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.nxtbox.ResumeLayout(False)
        Me.nxtbox.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.pinb.ResumeLayout(False)
        Me.pinb.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.dev_tab.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents webll As System.Windows.Forms.LinkLabel
    Friend WithEvents helpll As System.Windows.Forms.LinkLabel
    Friend WithEvents devicell As System.Windows.Forms.LinkLabel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents desc As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents nxtbox As System.Windows.Forms.GroupBox
    Friend WithEvents nxt4 As System.Windows.Forms.ComboBox
    Friend WithEvents nxt3 As System.Windows.Forms.ComboBox
    Friend WithEvents nxt1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents nxt2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents pinb As System.Windows.Forms.GroupBox
    Friend WithEvents devcfg As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents defaultL As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents importll As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents updhelp As System.Windows.Forms.LinkLabel
    Friend WithEvents dev_tab As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ard_devL As System.Windows.Forms.ListBox
    Friend WithEvents pic_devL As System.Windows.Forms.ListBox
    Friend WithEvents pro_devL As System.Windows.Forms.ListBox

End Class
