''' <summary>
''' Dialog that edits one station as a semicolon-separated key: ControllerValues fills the text
''' boxes from an existing key, the OK handler rebuilds the key from them, and ControllerKey returns
''' it. The key starts with STATION and carries Host, Offline and Folder entries, each only when its
''' box is not empty. A host is required before the dialog closes with OK, and the texts are
''' translated on load through the translator passed to the constructor.
''' </summary>
Public Class frmAddStation
    Private m_key As String
    Private m_ZallenixTranslate As ZallenixTranslate

    Public Sub New(ByRef ZallenixTranslate As ZallenixTranslate)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_ZallenixTranslate = ZallenixTranslate

    End Sub

    Private Sub frmAddStation_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Translations
        m_ZallenixTranslate.TranslateForm(Me)

    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        m_key = "STATION"
        If txtHost.Text <> String.Empty Then
            m_key = m_key & ";Host:" & txtHost.Text
        End If
        If txtOfflineExe.Text <> String.Empty Then
            m_key = m_key & ";Offline:" & txtOfflineExe.Text
        End If
        If txtDefaultFolder.Text <> String.Empty Then
            m_key = m_key & ";Folder:" & txtDefaultFolder.Text
        End If
        ' Without a host the key is still built, but the dialog stays open.
        If txtHost.Text = String.Empty Then
            MsgBox(m_ZallenixTranslate.TranslateText("NoIpOrHostname"), MsgBoxStyle.Information, m_ZallenixTranslate.TranslateText("EingabeFehler"))
        Else
            Me.Close()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub btnAbbrechen_Click(sender As System.Object, e As System.EventArgs) Handles btnAbbrechen.Click
        Me.Close()
    End Sub

    Public ReadOnly Property ControllerKey As String
        Get
            ControllerKey = m_key
        End Get
    End Property

    Public WriteOnly Property ControllerValues As String
        Set(value As String)
            Dim ControllerKey As String
            ControllerKey = value
            ' A key with no entries, just "STATION", lacks the semicolon and fills no box.
            If (ControllerKey.StartsWith("STATION;")) Then
                Dim arr As String() = ControllerKey.Split(";"c)
                For Each data As String In arr
                    ControllerKey = data
                    If ControllerKey.StartsWith("Host:") Then
                        ' The offsets 5, 8 and 7 here and below skip the prefixes Host:, Offline:
                        ' and Folder:.
                        txtHost.Text = ControllerKey.Substring(5)
                    End If
                    If ControllerKey.StartsWith("Offline:") Then
                        txtOfflineExe.Text = ControllerKey.Substring(8)
                    End If
                    If ControllerKey.StartsWith("Folder:") Then
                        txtDefaultFolder.Text = ControllerKey.Substring(7)
                    End If
                Next
            End If
        End Set
    End Property

End Class
