Imports ZALLENIX.ZallenixLib

Namespace Global.ZALLENIX.EventList

    ''' <summary>
    ''' Event list of the main window: time, level and text of each message, newest first, holding
    ''' at most MaxEvents lines. Messages from other threads are handed to the UI thread.
    ''' </summary>
    Public Class ucEventList
        Inherits UserControl

        Private lvEvents As New ListView

        Public Property MaxEvents As Integer = 100

        Public Sub New()
            lvEvents.Dock = DockStyle.Fill
            lvEvents.View = View.Details
            lvEvents.FullRowSelect = True
            lvEvents.Columns.Add("Zeit", 130)
            lvEvents.Columns.Add("Level", 80)
            lvEvents.Columns.Add("Meldung", 800)
            Controls.Add(lvEvents)
        End Sub

        Public Sub addEvent(ByVal Text As String, ByVal Level As LogLevelEnum)
            If InvokeRequired Then
                BeginInvoke(New Action(Of String, LogLevelEnum)(AddressOf addEvent), Text, Level)
                Return
            End If
            Dim Item As New ListViewItem(New String() {Now.ToString, Level.ToString, Text})
            If Level <= LogLevelEnum.Warning Then Item.ForeColor = If(Level <= LogLevelEnum.Error, Color.Red, Color.DarkOrange)
            lvEvents.Items.Insert(0, Item)
            Do While lvEvents.Items.Count > MaxEvents
                lvEvents.Items.RemoveAt(lvEvents.Items.Count - 1)
            Loop
        End Sub

    End Class

End Namespace
