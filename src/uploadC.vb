' Lets the user share the current program under a chosen name. Loading turns away users with no
' registered name, and holding Shift offers to share the whole directory through dirupload. OK
' stores the typed name in globals.pifo, and updateinfo fills any still-blank name or hardware.
' The program is then packed, and doUpload runs under a progress dialog whose result reaches
' uploadDone.
Imports vpwidget

Public Class uploadC
	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		InitializeComponent()
		' OK is wired here rather than with Handles, so adding Handles would run it twice.
		AddHandler OK_Button.Click, AddressOf OK_Button_Click
	End Sub

	Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub

	Sub updateinfo()
		' Fills only blanks: the tab's name is used just when the tab is named.
		If globals.pifo.name = "" Then
			If globals.curTab.named Then
				globals.pifo.name = globals.curTab.name
			End If
		End If
		If globals.pifo.hardware = "" Then
			globals.pifo.hardware = globals.curhw.name
		End If
	End Sub
	Sub uploadDone(ByRef res As Integer)
		' Only result 1 opens the share page.
		If res = 1 Then
			vpwidget.globals.extd.openDos("http://vendor.example/products/12blocks/share")
		End If
	End Sub
	Sub uploadDone2(ByRef res As Integer)
	End Sub
	Private Sub uploadC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
		If vplib.Reg.getname() = "" Then
			MessageBox2.Show("Sorry, only registered users can share projects")
			Close()
		Else
			If My.Computer.Keyboard.ShiftKeyDown Then
        MessageBox2.Show("Do you want to share files in curred directory on the internet?", "Upload Directory?", MessageBoxButtons.YesNo, AddressOf dodirload)
			End If
		End If
		TextBox1.Text = globals.pifo.name
	End Sub
  Private Sub dodirload(ByVal v As Windows.Forms.DialogResult)
    If v = Windows.Forms.DialogResult.Yes Then
      Me.dirupload()
    End If

  End Sub
  ' Shares the current program under the name typed in.
  Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ' Set before updateinfo, so an empty box falls back to the tab's name.
    globals.pifo.name = TextBox1.Text
    updateinfo()
    globals.pifo.pack(TextBox1.Text)
    vpwidget.ProgressD.Run(vplib.Globals.md, "Sharing " & TextBox1.Text, 60000, AddressOf globals.pifo.doUpload, "", AddressOf uploadDone)
    Me.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub
  ' Shares every program file (.12b) of the current directory.
  Sub dirupload()
    ' Top-level .12b files only, each sent in its own request with mode 3.
    For Each f As String In System.IO.Directory.GetFiles(globals.curTab.dir, "*.12b")
      Dim q As New System.Collections.Specialized.NameValueCollection()
      Dim l As New List(Of vpwidget.ExtData.fileitem)
      q("mode") = "3"
      q("author") = vplib.Reg.getname()
      q("name") = System.IO.Path.GetFileNameWithoutExtension(f)
      q("fname") = System.IO.Path.GetFileName(f)
      l.Add(New vpwidget.ExtData.fileitem("12B", f))
      vpwidget.globals.extd.HttpUploadFile("http://programshare.example/12bshare/index.php", q, l)
    Next
  End Sub
End Class
