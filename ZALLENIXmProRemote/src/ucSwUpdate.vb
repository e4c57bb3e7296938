''' <summary>
''' Shows one station's software-update progress: callers push a bar value and a message through the
''' write-only properties, and the stop button raises StopUpdate with the host text currently shown.
''' </summary>
Public Class ucSwUpdate
    Event StopUpdate(IpAddress As String)

    Sub New(ByVal StationName As String, ByVal IpAddress As String)
        MyBase.New()

        InitializeComponent()
        txtName.Text = StationName
        txtHost.Text = IpAddress
    End Sub

    Public WriteOnly Property SetStatus As Integer
        Set(value As Integer)
            progBarUpdate.Value = value
        End Set
    End Property

    Public WriteOnly Property SetStatusMessage As String
        Set(value As String)
            progBarUpdate.Text = value
        End Set
    End Property

    Public Property IpAddress As String
        Get
            ' The address is read back from txtHost, so any later edit of that box is what
            ' StopUpdate reports.
            IpAddress = txtHost.Text
        End Get
        Set(value As String)
            txtHost.Text = value
        End Set
    End Property

    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        RaiseEvent StopUpdate(IpAddress)
    End Sub
End Class
