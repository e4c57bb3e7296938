' Shows product information and a list of documentation files in an info user control. The host
' may pass a documentation folder through SetDokuPath before the control loads. The Load handler
' then fills the labels from assembly attributes and scans that folder for files whose names carry
' a language tag, falling back through other languages and folders. It also sets the group caption
' by how many files were found. Clicking an entry opens the file whose full path is stored as the
' item key.
Imports System.Globalization
Imports System.Threading
Imports System.Resources
Imports System.Reflection
Imports System.IO

Public Class ucSoftwareHelp

    ''' <summary>
    ''' Folder set by SetDokuPath; when it stays empty, the default ".\Dokumentation" folder is
    ''' used.
    ''' </summary>
    Dim m_DocumentationPath As String = String.Empty
    Dim m_ResMgr As System.Resources.ResourceManager
    ''' <summary>
    ''' UI culture captured in Load and used for every group caption lookup in m_ResMgr.
    ''' </summary>
    Dim ci As CultureInfo

    Sub New()

        m_ResMgr = New Resources.ResourceManager("ZALLENIX.mProRemote.Strings", Reflection.Assembly.GetExecutingAssembly)
        InitializeComponent()

        ' Hinzufügen von Initialisierungen nach dem InitializeComponent()-Aufruf.

    End Sub

    ''' <summary>
    ''' The path is only stored here and takes effect when Load runs, so it must be set before the
    ''' control is first shown.
    ''' </summary>
    Public Sub SetDokuPath(ByRef sDocumentationPath As String)

        m_DocumentationPath = sDocumentationPath

    End Sub

    Private Sub ucSoftwareHelp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim sSpache As String = Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName
        ci = System.Threading.Thread.CurrentThread.CurrentUICulture
        Dim CnfigAttribute() As Object

        Dim sAssemblyConfiguration As String

        CnfigAttribute = System.Reflection.Assembly.GetExecutingAssembly().GetCustomAttributes(GetType(System.Reflection.AssemblyConfigurationAttribute), False)
        sAssemblyConfiguration = CType(CnfigAttribute(0), System.Reflection.AssemblyConfigurationAttribute).Configuration
        ' Each "|" in the configuration attribute becomes a line break, so the label can show
        ' several lines.
        sAssemblyConfiguration = sAssemblyConfiguration.Replace("|", vbCrLf)

        'Verwenden von My-Resources
        ' Titel in der Form "Info <Anwendungstitel>" einrichten.
        Dim sTitle As String
        If My.Application.Info.Title <> "" Then
            sTitle = My.Application.Info.Title
        Else
            sTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("Info {0}", sTitle)

        ' Dialogfeldsteuerelemente initialisieren.
        Me.LabelProductName.Text = My.Application.Info.ProductName
        Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Me.labelAssemblyConfiguration.Text = sAssemblyConfiguration
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.AssemblyDescription.Text = My.Application.Info.Description

        ' AppDoc Pfad fertigstellen (darf keine Variable (%Programmspeicherort%) enthalten)
        Dim sDocPath As String = String.Empty

        ' A ":\" marks a drive-letter path such as "D:\Docs", which is used as is; anything else
        ' is taken relative to the current directory.
        If m_DocumentationPath.IndexOf(":\") > -1 Then
            ' Absoluter Pfad -> übernehmen
            sDocPath = m_DocumentationPath
        Else
            If m_DocumentationPath <> String.Empty Then
                ' Relativer Pfad ab .Application -> vervollständigen
                sDocPath = ".\" & m_DocumentationPath
            Else
                sDocPath = ".\Dokumentation"
            End If
        End If

        ' Cleared first so that a repeated Load does not add the same files twice.
        DokuBar.Groups(0).Items.Clear()

        ' Dokumentationen in der aktuellen Sprache anzeigen
        AddDocumentationsToExplorerBar(sDocPath, sSpache)


        ' falls noch keine gefunden ...
        If DokuBar.Groups(0).Items.Count = 0 Then

            ' Each fallback runs only if the earlier attempt found nothing: for UI culture "it"
            ' with no "_it" files, English files are tried next, then German, then French.
            AddDocumentationsToExplorerBar(sDocPath, "en")

        End If

        If DokuBar.Groups(0).Items.Count = 0 Then

            AddDocumentationsToExplorerBar(sDocPath, "de")

        End If

        If DokuBar.Groups(0).Items.Count = 0 Then

            AddDocumentationsToExplorerBar(sDocPath, "fr")

        End If

        If DokuBar.Groups(0).Items.Count = 0 Then

            ' Last resort is a folder three levels above the current directory, where files of all
            ' three languages are added together.
            AddDocumentationsToExplorerBar("..\..\..\Dokumentation", "de")
            AddDocumentationsToExplorerBar("..\..\..\Dokumentation", "en")
            AddDocumentationsToExplorerBar("..\..\..\Dokumentation", "fr")

        End If

        ' The caption depends on the count: one file gives the singular text, more files give the
        ' plural, and none gives the no-documentation text.
        If DokuBar.Groups(0).Items.Count = 1 Then

            DokuBar.Groups(0).Text = m_ResMgr.GetString("Dokumentation", ci)

        ElseIf DokuBar.Groups(0).Items.Count > 1 Then

            DokuBar.Groups(0).Text = m_ResMgr.GetString("Dokumentationen", ci)

        Else

            DokuBar.Groups(0).Text = m_ResMgr.GetString("NoDocuAvailable", ci)

        End If


    End Sub

    Private Sub AddDocumentationsToExplorerBar(ByVal docFolder As String, ByVal language As String)

        Dim di As New DirectoryInfo(docFolder)
        Dim fi As FileInfo

        If di.Exists Then

            For Each fi In di.GetFiles()

                ' The tag may appear anywhere in the name and must match case; "Handbuch_de.pdf"
                ' matches language "de".
                If fi.Name.IndexOf("_" & language) > -1 Then
                    AddExplorerBarItem(fi.Name, fi.FullName)
                Else
                    ' nicht die passende Sprache -> ignorieren
                End If

            Next
        End If

    End Sub

    Private Sub AddExplorerBarItem(ByVal sText As String, ByVal sLink As String)

        Dim newItem As New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem

        newItem.Text = sText
        ' The full path serves as the key because the click handler starts it directly.
        newItem.Key = sLink
        ' The file's shell-associated icon is turned into bitmaps for both sizes, and the icon
        ' itself is disposed after copying.
        Using FileIcon As Icon = Icon.ExtractAssociatedIcon(sLink)
            newItem.Settings.AppearancesLarge.Appearance.Image = FileIcon.ToBitmap
            newItem.Settings.AppearancesSmall.Appearance.Image = FileIcon.ToBitmap
        End Using

        DokuBar.Groups(0).Items.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem() {newItem})

    End Sub

    Private Sub DokuBar_ItemClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.ItemEventArgs) Handles DokuBar.ItemClick

        Try

            ' Opens the file with the application associated with its type; any failure is shown
            ' in a message box instead of being thrown.
            Process.Start(e.Item.Key)

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim notpad As ProcessStartInfo
        Dim pfad As String

        ' Opens a license text file in Notepad, taken from the folder returned by AppPath.
        pfad = ZallenixLib.Allgemein.AppPath() & "\Renci.SshNet LICENSE.txt"

        notpad = New ProcessStartInfo("Notepad.exe", pfad)

        Process.Start(notpad)
    End Sub
End Class
