Imports OpenTK.Graphics.OpenGL
Imports vpwidget

Public NotInheritable Class About
    Implements vpwidget.hform

    Private logo As System.Drawing.Image

    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set the title of the form.
        Dim applicationTitle As String
        ' An empty Title falls back to the assembly name without its extension.
        If My.Application.Info.Title <> "" Then
            applicationTitle = My.Application.Info.Title
        Else
            applicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", applicationTitle)
        ' Initialize all of the text displayed on the About Box.
        Me.LabelProductName.Text = String.Format("{0} v{1}.{2}.{3}", My.Application.Info.ProductName, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)
        Me.LabelVersion.Text = vplib.Register.rgstrgetAbout()
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
        Me.TextBoxDescription.Text = My.Application.Info.Description
        ' The old image is disposed only after the new one is assigned, so repeated load calls
        ' don't leave logos undisposed.
        Dim oldLogo As System.Drawing.Image = logo
        logo = System.Drawing.Image.FromFile(globals.pcmb({extd.visdir, "AboutScreen.png"}))
        Me.LogoPictureBox.Image = logo
        If oldLogo IsNot Nothing Then oldLogo.Dispose()
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        close()
    End Sub

    Public Sub close() Implements hform.close
        MyBase.Close()
        RaiseEvent hclose()
        ' The picture box drops its reference before the logo is disposed.
        Me.LogoPictureBox.Image = Nothing
        If logo IsNot Nothing Then logo.Dispose()
    End Sub

    Public Event hclose() Implements hform.hclose

    Public Sub load() Implements hform.load
        AboutBox1_Load(Nothing, Nothing)
    End Sub

    Public Sub focus() Implements hform.focus

    End Sub
End Class
