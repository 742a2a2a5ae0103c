<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(main))
        Me.mainedit = New System.Windows.Forms.Panel()
        Me.statusL = New System.Windows.Forms.LinkLabel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.libScroll = New System.Windows.Forms.VScrollBar()
        Me.scrollV = New System.Windows.Forms.VScrollBar()
        Me.scrollH = New System.Windows.Forms.HScrollBar()
        Me.liblink = New System.Windows.Forms.LinkLabel()
        Me.appLogo = New System.Windows.Forms.Label()
        Me.mainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SampleStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TutorialStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.CommunityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportBlocksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.RecentFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoSaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.FindToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.PreferencesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DCode = New System.Windows.Forms.ToolStripMenuItem()
        Me.BlocksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CodeForDebuggingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RunToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RunToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadToEEPROMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ControlDeviceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ResetHardwareToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectDisconnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.StopDeviceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComPortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LibraryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DebugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DebugIn12BlocksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.PauseConnectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetBreakpointToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SingleStepToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.InsertTerminalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertViewValuesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertGraphToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GettingStartedGuideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.RegisterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckForUpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportABugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Visit12BlockscomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.dialogp = New System.Windows.Forms.Panel()
        Me.titleL = New System.Windows.Forms.Label()
        Me.dialogbgnd = New System.Windows.Forms.Panel()
        Me.closeb = New System.Windows.Forms.Button()
        Me.mainedit.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.dialogbgnd.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainedit
        '
        Me.mainedit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mainedit.Controls.Add(Me.statusL)
        Me.mainedit.Controls.Add(Me.StatusStrip1)
        Me.mainedit.Controls.Add(Me.libScroll)
        Me.mainedit.Controls.Add(Me.scrollV)
        Me.mainedit.Controls.Add(Me.scrollH)
        Me.mainedit.Controls.Add(Me.liblink)
        Me.mainedit.Location = New System.Drawing.Point(0, 59)
        Me.mainedit.Name = "mainedit"
        Me.mainedit.Size = New System.Drawing.Size(746, 511)
        Me.mainedit.TabIndex = 0
        '
        'statusL
        '
        Me.statusL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.statusL.AutoSize = True
        Me.statusL.Location = New System.Drawing.Point(0, 497)
        Me.statusL.Name = "statusL"
        Me.statusL.Size = New System.Drawing.Size(0, 13)
        Me.statusL.TabIndex = 12
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Location = New System.Drawing.Point(3, 309)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(556, 22)
        Me.StatusStrip1.TabIndex = 11
        Me.StatusStrip1.Text = "StatusStrip1"
        Me.StatusStrip1.Visible = False
        '
        'libScroll
        '
        Me.libScroll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.libScroll.Location = New System.Drawing.Point(0, 39)
        Me.libScroll.Name = "libScroll"
        Me.libScroll.Size = New System.Drawing.Size(18, 454)
        Me.libScroll.SmallChange = 10
        Me.libScroll.TabIndex = 4
        '
        'scrollV
        '
        Me.scrollV.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.scrollV.Location = New System.Drawing.Point(727, 40)
        Me.scrollV.Name = "scrollV"
        Me.scrollV.Size = New System.Drawing.Size(18, 453)
        Me.scrollV.SmallChange = 10
        Me.scrollV.TabIndex = 3
        '
        'scrollH
        '
        Me.scrollH.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.scrollH.Location = New System.Drawing.Point(132, 494)
        Me.scrollH.Name = "scrollH"
        Me.scrollH.Size = New System.Drawing.Size(597, 18)
        Me.scrollH.SmallChange = 10
        Me.scrollH.TabIndex = 2
        '
        'liblink
        '
        Me.liblink.AutoSize = True
        Me.liblink.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.liblink.Location = New System.Drawing.Point(4, 4)
        Me.liblink.Name = "liblink"
        Me.liblink.Size = New System.Drawing.Size(36, 16)
        Me.liblink.TabIndex = 12
        Me.liblink.TabStop = True
        Me.liblink.Tag = "Hardware Manager"
        Me.liblink.Text = "none"
        Me.liblink.Visible = False
        '
        'appLogo
        '
        Me.appLogo.AutoSize = True
        Me.appLogo.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.appLogo.Location = New System.Drawing.Point(0, 24)
        Me.appLogo.Name = "appLogo"
        Me.appLogo.Size = New System.Drawing.Size(126, 32)
        Me.appLogo.TabIndex = 5
        Me.appLogo.Text = "12Blocks"
        '
        'mainToolStrip
        '
        Me.mainToolStrip.BackColor = System.Drawing.Color.White
        Me.mainToolStrip.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.mainToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.mainToolStrip.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.mainToolStrip.Location = New System.Drawing.Point(132, 30)
        Me.mainToolStrip.Name = "mainToolStrip"
        Me.mainToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.mainToolStrip.Size = New System.Drawing.Size(102, 25)
        Me.mainToolStrip.TabIndex = 8
        Me.mainToolStrip.Text = "ToolStrip1"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.ViewToolStripMenuItem, Me.RunToolStripMenuItem, Me.DebugToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(746, 24)
        Me.MenuStrip1.TabIndex = 10
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.ToolStripSeparator8, Me.OpenMenuItem2, Me.ToolStripMenuItem1, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.CloseToolStripMenuItem, Me.ToolStripSeparator2, Me.SampleStripMenuItem2, Me.TutorialStripMenuItem, Me.ToolStripSeparator16, Me.CommunityToolStripMenuItem, Me.ToolStripSeparator3, Me.ImportBlocksToolStripMenuItem, Me.PrintToolStripMenuItem, Me.ToolStripSeparator10, Me.RecentFilesToolStripMenuItem, Me.ToolStripSeparator4, Me.ExitToolStripMenuItem, Me.TestToolStripMenuItem, Me.AutoSaveToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.NewToolStripMenuItem.Text = "&New"
        Me.NewToolStripMenuItem.ToolTipText = "Create a new worksheet"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(155, 6)
        '
        'OpenMenuItem2
        '
        Me.OpenMenuItem2.Name = "OpenMenuItem2"
        Me.OpenMenuItem2.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenMenuItem2.Size = New System.Drawing.Size(158, 22)
        Me.OpenMenuItem2.Text = "&Open"
        Me.OpenMenuItem2.ToolTipText = "Open a file"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(155, 6)
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.SaveToolStripMenuItem.Text = "&Save"
        Me.SaveToolStripMenuItem.ToolTipText = "Save a file"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save &As"
        Me.SaveAsToolStripMenuItem.ToolTipText = "Save a file to a new name"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.CloseToolStripMenuItem.Text = "&Close"
        Me.CloseToolStripMenuItem.ToolTipText = "Close the worksheet"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(155, 6)
        '
        'SampleStripMenuItem2
        '
        Me.SampleStripMenuItem2.Name = "SampleStripMenuItem2"
        Me.SampleStripMenuItem2.Size = New System.Drawing.Size(158, 22)
        Me.SampleStripMenuItem2.Tag = "Sample"
        Me.SampleStripMenuItem2.Text = "&Examples"
        Me.SampleStripMenuItem2.ToolTipText = "Open a file"
        '
        'TutorialStripMenuItem
        '
        Me.TutorialStripMenuItem.Name = "TutorialStripMenuItem"
        Me.TutorialStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.TutorialStripMenuItem.Tag = "Sample"
        Me.TutorialStripMenuItem.Text = "&Tutorials"
        Me.TutorialStripMenuItem.ToolTipText = "Open a file"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(155, 6)
        '
        'CommunityToolStripMenuItem
        '
        Me.CommunityToolStripMenuItem.Name = "CommunityToolStripMenuItem"
        Me.CommunityToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.CommunityToolStripMenuItem.Tag = "ols"
        Me.CommunityToolStripMenuItem.Text = "Online &Learning"
        Me.CommunityToolStripMenuItem.ToolTipText = "Access the online learning system"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(155, 6)
        '
        'ImportBlocksToolStripMenuItem
        '
        Me.ImportBlocksToolStripMenuItem.Name = "ImportBlocksToolStripMenuItem"
        Me.ImportBlocksToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.ImportBlocksToolStripMenuItem.Text = "Import Blocks"
        Me.ImportBlocksToolStripMenuItem.ToolTipText = "Import code to create custom blocks"
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.PrintToolStripMenuItem.Text = "&Print"
        Me.PrintToolStripMenuItem.ToolTipText = "Print the worksheet"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(155, 6)
        '
        'RecentFilesToolStripMenuItem
        '
        Me.RecentFilesToolStripMenuItem.Name = "RecentFilesToolStripMenuItem"
        Me.RecentFilesToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.RecentFilesToolStripMenuItem.Text = "Recent Files"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(155, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeyDisplayString = "Q"
        Me.ExitToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.ExitToolStripMenuItem.Text = "&Exit"
        Me.ExitToolStripMenuItem.ToolTipText = "Exit application"
        '
        'TestToolStripMenuItem
        '
        Me.TestToolStripMenuItem.Name = "TestToolStripMenuItem"
        Me.TestToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.TestToolStripMenuItem.Text = "Test"
        Me.TestToolStripMenuItem.Visible = False
        '
        'AutoSaveToolStripMenuItem
        '
        Me.AutoSaveToolStripMenuItem.Name = "AutoSaveToolStripMenuItem"
        Me.AutoSaveToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.AutoSaveToolStripMenuItem.Text = "AutoSave"
        Me.AutoSaveToolStripMenuItem.Visible = False
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem, Me.ToolStripSeparator6, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.SelectAllToolStripMenuItem, Me.ToolStripSeparator12, Me.FindToolStripMenuItem, Me.ToolStripSeparator15, Me.PreferencesToolStripMenuItem, Me.FontToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.EditToolStripMenuItem.Text = "&Edit"
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.UndoToolStripMenuItem.Text = "&Undo"
        Me.UndoToolStripMenuItem.ToolTipText = "Undo last action"
        '
        'RedoToolStripMenuItem
        '
        Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
        Me.RedoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.RedoToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.RedoToolStripMenuItem.Text = "&Redo"
        Me.RedoToolStripMenuItem.ToolTipText = "Redo action"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(161, 6)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.CutToolStripMenuItem.Text = "Cu&t"
        Me.CutToolStripMenuItem.ToolTipText = "Cut selected blocks"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.CopyToolStripMenuItem.Text = "&Copy"
        Me.CopyToolStripMenuItem.ToolTipText = "Copy selected blocks"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.PasteToolStripMenuItem.Text = "&Paste"
        Me.PasteToolStripMenuItem.ToolTipText = "Paste blocks from clipboard"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.DeleteToolStripMenuItem.Text = "&Delete"
        Me.DeleteToolStripMenuItem.ToolTipText = "Delete blocks"
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        Me.SelectAllToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.SelectAllToolStripMenuItem.Text = "Select All"
        Me.SelectAllToolStripMenuItem.ToolTipText = "Select all blocks"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(161, 6)
        '
        'FindToolStripMenuItem
        '
        Me.FindToolStripMenuItem.Name = "FindToolStripMenuItem"
        Me.FindToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.FindToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.FindToolStripMenuItem.Text = "Find"
        Me.FindToolStripMenuItem.ToolTipText = "Find functions and variables"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(161, 6)
        '
        'PreferencesToolStripMenuItem
        '
        Me.PreferencesToolStripMenuItem.Name = "PreferencesToolStripMenuItem"
        Me.PreferencesToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.PreferencesToolStripMenuItem.Text = "Preferences"
        '
        'FontToolStripMenuItem
        '
        Me.FontToolStripMenuItem.Name = "FontToolStripMenuItem"
        Me.FontToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.FontToolStripMenuItem.Text = "Font"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CodeToolStripMenuItem, Me.DCode, Me.BlocksToolStripMenuItem, Me.CodeForDebuggingToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ViewToolStripMenuItem.Text = "&View"
        '
        'CodeToolStripMenuItem
        '
        Me.CodeToolStripMenuItem.Name = "CodeToolStripMenuItem"
        Me.CodeToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.CodeToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.CodeToolStripMenuItem.Text = "&Code"
        Me.CodeToolStripMenuItem.ToolTipText = "View source code equivalent to blocks in text editor"
        '
        'DCode
        '
        Me.DCode.Name = "DCode"
        Me.DCode.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.DCode.Size = New System.Drawing.Size(225, 22)
        Me.DCode.Text = "DCode"
        '
        'BlocksToolStripMenuItem
        '
        Me.BlocksToolStripMenuItem.Name = "BlocksToolStripMenuItem"
        Me.BlocksToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.BlocksToolStripMenuItem.Text = "Blocks"
        '
        'CodeForDebuggingToolStripMenuItem
        '
        Me.CodeForDebuggingToolStripMenuItem.Name = "CodeForDebuggingToolStripMenuItem"
        Me.CodeForDebuggingToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.CodeForDebuggingToolStripMenuItem.Tag = "GenCode"
        Me.CodeForDebuggingToolStripMenuItem.Text = "Code for Debugging (Expert)"
        Me.CodeForDebuggingToolStripMenuItem.ToolTipText = "View code as it will be compiled"
        '
        'RunToolStripMenuItem
        '
        Me.RunToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RunToolStripMenuItem1, Me.LoadToEEPROMToolStripMenuItem, Me.ControlDeviceToolStripMenuItem, Me.ToolStripSeparator7, Me.ResetHardwareToolStripMenuItem, Me.ConnectDisconnectToolStripMenuItem, Me.ToolStripSeparator11, Me.StopDeviceToolStripMenuItem, Me.ComPortToolStripMenuItem, Me.LibraryToolStripMenuItem})
        Me.RunToolStripMenuItem.Name = "RunToolStripMenuItem"
        Me.RunToolStripMenuItem.Size = New System.Drawing.Size(54, 20)
        Me.RunToolStripMenuItem.Text = "&Device"
        '
        'RunToolStripMenuItem1
        '
        Me.RunToolStripMenuItem1.Name = "RunToolStripMenuItem1"
        Me.RunToolStripMenuItem1.ShortcutKeyDisplayString = "R"
        Me.RunToolStripMenuItem1.ShortcutKeys = System.Windows.Forms.Keys.F10
        Me.RunToolStripMenuItem1.Size = New System.Drawing.Size(183, 22)
        Me.RunToolStripMenuItem1.Tag = "Run"
        Me.RunToolStripMenuItem1.Text = "Run"
        Me.RunToolStripMenuItem1.ToolTipText = "Load to RAM and run"
        '
        'LoadToEEPROMToolStripMenuItem
        '
        Me.LoadToEEPROMToolStripMenuItem.Name = "LoadToEEPROMToolStripMenuItem"
        Me.LoadToEEPROMToolStripMenuItem.ShortcutKeyDisplayString = "B"
        Me.LoadToEEPROMToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F11
        Me.LoadToEEPROMToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.LoadToEEPROMToolStripMenuItem.Tag = "Burn to EEPROM"
        Me.LoadToEEPROMToolStripMenuItem.Text = "Burn"
        Me.LoadToEEPROMToolStripMenuItem.ToolTipText = "Compile and load worksheet to permanent EEPROM"
        '
        'ControlDeviceToolStripMenuItem
        '
        Me.ControlDeviceToolStripMenuItem.Name = "ControlDeviceToolStripMenuItem"
        Me.ControlDeviceToolStripMenuItem.ShortcutKeyDisplayString = "I"
        Me.ControlDeviceToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.ControlDeviceToolStripMenuItem.Text = "Control Device"
        Me.ControlDeviceToolStripMenuItem.ToolTipText = "Control device interactively"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(180, 6)
        '
        'ResetHardwareToolStripMenuItem
        '
        Me.ResetHardwareToolStripMenuItem.Name = "ResetHardwareToolStripMenuItem"
        Me.ResetHardwareToolStripMenuItem.ShortcutKeyDisplayString = "7"
        Me.ResetHardwareToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F7
        Me.ResetHardwareToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.ResetHardwareToolStripMenuItem.Text = "Reset Hardware"
        '
        'ConnectDisconnectToolStripMenuItem
        '
        Me.ConnectDisconnectToolStripMenuItem.Name = "ConnectDisconnectToolStripMenuItem"
        Me.ConnectDisconnectToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.ConnectDisconnectToolStripMenuItem.Text = "Connect/Disconnect"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(180, 6)
        '
        'StopDeviceToolStripMenuItem
        '
        Me.StopDeviceToolStripMenuItem.Name = "StopDeviceToolStripMenuItem"
        Me.StopDeviceToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.StopDeviceToolStripMenuItem.Text = "Stop Device"
        '
        'ComPortToolStripMenuItem
        '
        Me.ComPortToolStripMenuItem.Name = "ComPortToolStripMenuItem"
        Me.ComPortToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.ComPortToolStripMenuItem.Tag = "Port Manager"
        Me.ComPortToolStripMenuItem.Text = "Configure Com Port"
        '
        'LibraryToolStripMenuItem
        '
        Me.LibraryToolStripMenuItem.Name = "LibraryToolStripMenuItem"
        Me.LibraryToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.LibraryToolStripMenuItem.Tag = "Hardware Manager"
        Me.LibraryToolStripMenuItem.Text = "Device Manager"
        '
        'DebugToolStripMenuItem
        '
        Me.DebugToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DebugIn12BlocksToolStripMenuItem, Me.ToolStripSeparator13, Me.PauseConnectionToolStripMenuItem, Me.SetBreakpointToolStripMenuItem, Me.SingleStepToolStripMenuItem, Me.ToolStripSeparator14, Me.InsertTerminalToolStripMenuItem, Me.InsertViewValuesToolStripMenuItem, Me.InsertGraphToolStripMenuItem})
        Me.DebugToolStripMenuItem.Name = "DebugToolStripMenuItem"
        Me.DebugToolStripMenuItem.Size = New System.Drawing.Size(54, 20)
        Me.DebugToolStripMenuItem.Text = "De&bug"
        '
        'DebugIn12BlocksToolStripMenuItem
        '
        Me.DebugIn12BlocksToolStripMenuItem.Name = "DebugIn12BlocksToolStripMenuItem"
        Me.DebugIn12BlocksToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.DebugIn12BlocksToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.DebugIn12BlocksToolStripMenuItem.Tag = "Debug"
        Me.DebugIn12BlocksToolStripMenuItem.Text = "Start &Debugging"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(177, 6)
        '
        'PauseConnectionToolStripMenuItem
        '
        Me.PauseConnectionToolStripMenuItem.Name = "PauseConnectionToolStripMenuItem"
        Me.PauseConnectionToolStripMenuItem.ShortcutKeyDisplayString = "P"
        Me.PauseConnectionToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F5), System.Windows.Forms.Keys)
        Me.PauseConnectionToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.PauseConnectionToolStripMenuItem.Tag = "Pause Connection"
        Me.PauseConnectionToolStripMenuItem.Text = "&Pause/Resume"
        '
        'SetBreakpointToolStripMenuItem
        '
        Me.SetBreakpointToolStripMenuItem.Name = "SetBreakpointToolStripMenuItem"
        Me.SetBreakpointToolStripMenuItem.ShortcutKeyDisplayString = "B"
        Me.SetBreakpointToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.SetBreakpointToolStripMenuItem.Text = "Clear &Breakpoints"
        '
        'SingleStepToolStripMenuItem
        '
        Me.SingleStepToolStripMenuItem.Name = "SingleStepToolStripMenuItem"
        Me.SingleStepToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F6
        Me.SingleStepToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.SingleStepToolStripMenuItem.Text = "&Single Step"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(177, 6)
        '
        'InsertTerminalToolStripMenuItem
        '
        Me.InsertTerminalToolStripMenuItem.Name = "InsertTerminalToolStripMenuItem"
        Me.InsertTerminalToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.InsertTerminalToolStripMenuItem.Text = "Insert &Terminal"
        '
        'InsertViewValuesToolStripMenuItem
        '
        Me.InsertViewValuesToolStripMenuItem.Name = "InsertViewValuesToolStripMenuItem"
        Me.InsertViewValuesToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.InsertViewValuesToolStripMenuItem.Text = "Insert View &Values"
        '
        'InsertGraphToolStripMenuItem
        '
        Me.InsertGraphToolStripMenuItem.Name = "InsertGraphToolStripMenuItem"
        Me.InsertGraphToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.InsertGraphToolStripMenuItem.Text = "Insert &Graph"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem1, Me.GettingStartedGuideToolStripMenuItem, Me.ToolStripSeparator5, Me.RegisterToolStripMenuItem, Me.CheckForUpdatesToolStripMenuItem, Me.ReportABugToolStripMenuItem, Me.Visit12BlockscomToolStripMenuItem, Me.ToolStripSeparator9, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'HelpToolStripMenuItem1
        '
        Me.HelpToolStripMenuItem1.Name = "HelpToolStripMenuItem1"
        Me.HelpToolStripMenuItem1.ShortcutKeyDisplayString = "H"
        Me.HelpToolStripMenuItem1.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.HelpToolStripMenuItem1.Size = New System.Drawing.Size(187, 22)
        Me.HelpToolStripMenuItem1.Tag = "Help"
        Me.HelpToolStripMenuItem1.Text = "&Reference"
        Me.HelpToolStripMenuItem1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.HelpToolStripMenuItem1.ToolTipText = "Show help manual"
        '
        'GettingStartedGuideToolStripMenuItem
        '
        Me.GettingStartedGuideToolStripMenuItem.Name = "GettingStartedGuideToolStripMenuItem"
        Me.GettingStartedGuideToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.GettingStartedGuideToolStripMenuItem.Tag = "Guide"
        Me.GettingStartedGuideToolStripMenuItem.Text = "&Getting Started Guide"
        Me.GettingStartedGuideToolStripMenuItem.ToolTipText = "Download the getting started guide"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(184, 6)
        '
        'RegisterToolStripMenuItem
        '
        Me.RegisterToolStripMenuItem.Name = "RegisterToolStripMenuItem"
        Me.RegisterToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.RegisterToolStripMenuItem.Text = "&Register"
        Me.RegisterToolStripMenuItem.ToolTipText = "Register your license"
        '
        'CheckForUpdatesToolStripMenuItem
        '
        Me.CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem"
        Me.CheckForUpdatesToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.CheckForUpdatesToolStripMenuItem.Tag = "updates"
        Me.CheckForUpdatesToolStripMenuItem.Text = "&Updates"
        Me.CheckForUpdatesToolStripMenuItem.ToolTipText = "Check to see if a software update is available"
        '
        'ReportABugToolStripMenuItem
        '
        Me.ReportABugToolStripMenuItem.Name = "ReportABugToolStripMenuItem"
        Me.ReportABugToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.ReportABugToolStripMenuItem.Text = "Report a &Bug"
        Me.ReportABugToolStripMenuItem.ToolTipText = "Report a bug so it gets fixed"
        '
        'Visit12BlockscomToolStripMenuItem
        '
        Me.Visit12BlockscomToolStripMenuItem.Name = "Visit12BlockscomToolStripMenuItem"
        Me.Visit12BlockscomToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.Visit12BlockscomToolStripMenuItem.Tag = "website"
        Me.Visit12BlockscomToolStripMenuItem.Text = "&12Blocks.com"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(184, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.AboutToolStripMenuItem.Text = "&About"
        Me.AboutToolStripMenuItem.ToolTipText = "Learn more about 12Blocks"
        '
        'dialogp
        '
        Me.dialogp.BackColor = System.Drawing.Color.Snow
        Me.dialogp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dialogp.Location = New System.Drawing.Point(49, 23)
        Me.dialogp.Name = "dialogp"
        Me.dialogp.Size = New System.Drawing.Size(185, 114)
        Me.dialogp.TabIndex = 11
        '
        'titleL
        '
        Me.titleL.BackColor = System.Drawing.Color.LightGray
        Me.titleL.Location = New System.Drawing.Point(46, 7)
        Me.titleL.Name = "titleL"
        Me.titleL.Size = New System.Drawing.Size(49, 13)
        Me.titleL.TabIndex = 0
        Me.titleL.Text = "Label3"
        '
        'dialogbgnd
        '
        Me.dialogbgnd.BackColor = System.Drawing.Color.Snow
        Me.dialogbgnd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.dialogbgnd.Controls.Add(Me.closeb)
        Me.dialogbgnd.Controls.Add(Me.titleL)
        Me.dialogbgnd.Controls.Add(Me.dialogp)
        Me.dialogbgnd.Location = New System.Drawing.Point(0, 63)
        Me.dialogbgnd.Name = "dialogbgnd"
        Me.dialogbgnd.Size = New System.Drawing.Size(330, 154)
        Me.dialogbgnd.TabIndex = 12
        Me.dialogbgnd.Visible = False
        '
        'closeb
        '
        Me.closeb.BackColor = System.Drawing.Color.DarkRed
        Me.closeb.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.closeb.ForeColor = System.Drawing.Color.White
        Me.closeb.Location = New System.Drawing.Point(216, 3)
        Me.closeb.Name = "closeb"
        Me.closeb.Size = New System.Drawing.Size(18, 24)
        Me.closeb.TabIndex = 12
        Me.closeb.Text = "X"
        Me.closeb.UseVisualStyleBackColor = False
        '
        'main
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(746, 570)
        Me.Controls.Add(Me.dialogbgnd)
        Me.Controls.Add(Me.mainedit)
        Me.Controls.Add(Me.mainToolStrip)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.appLogo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(300, 200)
        Me.Name = "main"
        Me.Text = "12Blocks"
        Me.mainedit.ResumeLayout(False)
        Me.mainedit.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.dialogbgnd.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mainedit As System.Windows.Forms.Panel
    Friend WithEvents appLogo As System.Windows.Forms.Label
    Friend WithEvents scrollV As System.Windows.Forms.VScrollBar
    Friend WithEvents scrollH As System.Windows.Forms.HScrollBar
    Friend WithEvents libScroll As System.Windows.Forms.VScrollBar
    Friend WithEvents mainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents TutorialStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RedoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadToEEPROMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HelpToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RegisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckForUpdatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportABugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetHardwareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StopDeviceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportBlocksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SampleStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Visit12BlockscomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ComPortToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LibraryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents liblink As System.Windows.Forms.LinkLabel
    Friend WithEvents CommunityToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GettingStartedGuideToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConnectDisconnectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RecentFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PreferencesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ControlDeviceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DebugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PauseConnectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SingleStepToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetBreakpointToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DebugIn12BlocksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InsertTerminalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertViewValuesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertGraphToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoSaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents statusL As System.Windows.Forms.LinkLabel
    Friend WithEvents dialogp As System.Windows.Forms.Panel
    Friend WithEvents titleL As System.Windows.Forms.Label
    Friend WithEvents dialogbgnd As System.Windows.Forms.Panel
    Friend WithEvents closeb As System.Windows.Forms.Button
    Friend WithEvents BlocksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CodeForDebuggingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
