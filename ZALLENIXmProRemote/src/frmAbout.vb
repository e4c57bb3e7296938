' Fills the about dialog's caption and labels from the running assembly's metadata when the form
' loads, and closes it when OK is pressed. Nothing is read again after loading, so the text shows
' the values present at that moment.
Imports System.Reflection
Imports Infragistics.Win
Imports Infragistics.Win.Misc
Imports System.IO

Public NotInheritable Class frmAbout



	Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Configuration-Property laden

		Dim attribute As AssemblyConfigurationAttribute
		Dim config As String

		' Configuration laden
		attribute = CType(Assembly.GetExecutingAssembly.GetCustomAttributes(GetType(AssemblyConfigurationAttribute), False)(0), AssemblyConfigurationAttribute)
		' Multizeilig machen
		config = attribute.Configuration
		' Every "|" becomes a line break, so a configuration of "Release|x64" is shown on two
		' lines.
		config = config.Replace("|", vbNewLine)
		' Title des Assembly
		Dim applicationTitle As String
		' When no title is set, the assembly name without its extension is used instead.
		If My.Application.Info.Title <> "" Then
			applicationTitle = My.Application.Info.Title
		Else
			applicationTitle = Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
		End If
		Me.Text = String.Format("Info {0}", applicationTitle)
		' weitere Properties
		Me.LabelProductName.Text = My.Application.Info.ProductName
		Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
		Me.labelAssemblyConfiguration.Text = config
		Me.LabelCopyright.Text = My.Application.Info.Copyright
		Me.LabelCompanyName.Text = My.Application.Info.CompanyName
		Me.AssemblyDescription.Text = My.Application.Info.Description
	End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
