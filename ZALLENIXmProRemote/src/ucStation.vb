''' <summary>
''' Shows a station's name and host, and raises StopRemote with the stored ProcessId when the stop
''' button is clicked.
''' </summary>
Public Class ucStation
    Public ProcessId As Long

    Event StopRemote(ProcessId As String)
    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        RaiseEvent StopRemote(ProcessId)
    End Sub

    Sub New(ByVal Station As String, ByVal HostName As String)
        MyBase.New()

        InitializeComponent()
        txtBezeichnung.Text = Station
        ' An empty host leaves txtIP's current text unchanged.
        If HostName <> String.Empty Then txtIP.Text = HostName
    End Sub
End Class
