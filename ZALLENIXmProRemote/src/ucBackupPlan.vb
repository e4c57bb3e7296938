' A user control for editing one backup plan: its name, destination folder, folder-naming format
' and start time. The four naming checkboxes share one handler that rebuilds a sample folder name.
' GetBackupFolderFormatForService and SetBackupFolderSettingsForService turn the same boxes into a
' bit mask and back. The host hears of renames and test requests through two events.
' ZallenixTranslateClass must be set before any checkbox change or rename, since both use the
' translator.
Imports System.Xml.XPath

Public Class ucBackupPlan
    Private ZallenixTranslate_m As ZallenixTranslate
    Private PlanName_m As String = String.Empty
    ''' <summary>
    ''' Stays -1 until the host sets ActiveIdx, and is passed unchanged with TestBackupPlan.
    ''' </summary>
    Private ActiveIdx_m As Integer = -1
    ''' <summary>
    ''' Backs DestPath. The only internal write is in btnTest_Click, so it can differ from the path
    ''' textbox until Test is clicked.
    ''' </summary>
    Private ActiveDestPath As String

    Public Property ActiveIdx() As Integer
        Set(ByVal Value As Integer)
            ActiveIdx_m = Value
        End Set
        Get
            Return ActiveIdx_m
        End Get
    End Property

    Public WriteOnly Property ZallenixTranslateClass() As ZallenixTranslate
        Set
            ZallenixTranslate_m = Value
        End Set
    End Property

    Public Property PlanName() As String
        Set(ByVal value As String)
            PlanName_m = value
        End Set
        Get
            Return PlanName_m
        End Get
    End Property

    Public Property DestPath() As String
        Set(ByVal value As String)
            ActiveDestPath = value
        End Set
        Get
            Return ActiveDestPath
        End Get
    End Property

    Public Event NewPlanNameInserted(ByVal NewPlanName As String)
    Public Event TestBackupPlan(ByVal sender As ucBackupPlan, ByVal TestPlanIdx As Integer)

    Private Sub btnBackupZielpfadauswahl_Click(sender As Object, e As EventArgs) Handles btnBackupZielpfadauswahl.Click
        Dim fd As New FolderBrowserDialog
        ' Seeding SelectedPath makes the dialog open at the current text. The ShowDialog result is
        ' not checked, so the textbox takes whatever SelectedPath holds afterwards.
        fd.SelectedPath = txtBackupZielpfad.Text
        fd.ShowDialog()
        txtBackupZielpfad.Text = fd.SelectedPath
    End Sub

    ''' <summary>
    ''' Shared by all four part boxes. Needs ZallenixTranslateClass set beforehand, or the translate
    ''' call fails on Nothing.
    ''' </summary>
    Private Sub cbControllerNameService_CheckedChanged(sender As Object, e As EventArgs) Handles cbControllerNameService.CheckedChanged, cbIpAddressService.CheckedChanged, _
                                                                                             cbDateService.CheckedChanged, cbTimeService.CheckedChanged
        ' Parts join in a fixed order with "_" only between them, so controller name plus date
        ' gives "[ name ]_[ YYYY-MM-DD ]".
        Dim strExample As String = String.Empty
        If cbControllerNameService.Checked Then
            strExample &= String.Format("[ {0} ]", ZallenixTranslate_m.TranslateText("Controllername", "cbAutoBackup_CheckedChanged"))
        End If
        If cbIpAddressService.Checked Then
            If strExample.Length > 0 Then
                strExample &= "_"
            End If
            strExample &= String.Format("[ {0} ]", ZallenixTranslate_m.TranslateText("Host_Addresse", "cbAutoBackup_CheckedChanged"))
        End If
        If cbDateService.Checked Then
            If strExample.Length > 0 Then
                strExample &= "_"
            End If
            strExample &= "[ YYYY-MM-DD ]"
        End If
        If cbTimeService.Checked Then
            If strExample.Length > 0 Then
                strExample &= "_"
            End If
            strExample &= "[ HH-mm-ss ]"
        End If
        ' Checking the box here raises this handler again, and that nested run sets the label.
        ' This run then appends the same single part and writes an identical label.
        If strExample = String.Empty Then
            cbControllerNameService.Checked = True
            strExample &= String.Format("[ {0} ]", ZallenixTranslate_m.TranslateText("Controllername", "cbAutoBackup_CheckedChanged"))
        End If
        lblBackupFolderStyleService.Text = strExample
    End Sub

    Public Function GetBackupFolderFormatForService() As Integer
        ' Bits are controller name 1, IP 2, date 4, time 8. For example, controller name plus date
        ' gives 5. It is 0 only when every box is clear.
        Dim iBackupFormat As Integer = 0
        If cbControllerNameService.Checked Then
            iBackupFormat += &H1
        End If
        If cbIpAddressService.Checked Then
            iBackupFormat += &H2
        End If
        If cbDateService.Checked Then
            iBackupFormat += &H4
        End If
        If cbTimeService.Checked Then
            iBackupFormat += &H8
        End If
        Return iBackupFormat
    End Function

    ''' <summary>
    ''' 0 is read as 1, controller name only. Each Checked change can raise CheckedChanged and
    ''' rebuild the example label. The controller name is set last, as the handler checks it
    ''' again whenever the other steps leave no box checked.
    ''' </summary>
    Public Sub SetBackupFolderSettingsForService(ByVal iBackupFormat As Integer)
        If iBackupFormat = 0 Then
            iBackupFormat = 1
        End If
        ' A value of 12, for example, checks date and time and clears IP and controller name.
        If (iBackupFormat And &H2) <> 0 Then
            cbIpAddressService.Checked = True
        Else
            cbIpAddressService.Checked = False
        End If
        If (iBackupFormat And &H4) <> 0 Then
            cbDateService.Checked = True
        Else
            cbDateService.Checked = False
        End If
        If (iBackupFormat And &H8) <> 0 Then
            cbTimeService.Checked = True
        Else
            cbTimeService.Checked = False
        End If
        If (iBackupFormat And &H1) <> 0 Then
            cbControllerNameService.Checked = True
        Else
            cbControllerNameService.Checked = False
        End If
    End Sub

    Private Sub btnPlanName_Click(sender As Object, e As EventArgs) Handles btnPlanName.Click
        Dim OldPlanName As String = PlanName_m
        ' InputBox returns an empty string when cancelled, and that is treated as keeping the old
        ' name.
        Dim NewPlanName As String = InputBox(ZallenixTranslate_m.TranslateText("InsertNewPlan", "InputBoxPlanName"), ZallenixTranslate_m.TranslateText("RenamePlan", "InputBoxPlanName"), OldPlanName)
        If NewPlanName = String.Empty Then
            NewPlanName = OldPlanName
        End If
        ' The event fires only on a real change, so re-entering the same name does nothing.
        If NewPlanName <> OldPlanName Then
            PlanName_m = NewPlanName
            RaiseEvent NewPlanNameInserted(PlanName_m)
        End If
    End Sub

    Private Sub btnTest_Click(sender As Object, e As EventArgs) Handles btnTest.Click
        ' An empty textbox leaves the previous DestPath in place rather than clearing it.
        If Not txtBackupZielpfad.Text = "" Then
            DestPath = txtBackupZielpfad.Text
        End If

        ' The host gets this control and ActiveIdx_m and must read DestPath and the other settings
        ' back from the sender.
        RaiseEvent TestBackupPlan(Me, ActiveIdx_m)
    End Sub

    ''' <summary>
    ''' Keeps only hour and minute, puts in today's date and
    ''' drops seconds: 1900-01-01 14:35:20 becomes today at 14:35:00.
    ''' </summary>
    Private Sub dtBackupStartValue_Validating(sender As Object, e As EventArgs) Handles dtBackupStartValue.Validating
        dtBackupStartValue.DateTime = New DateTime(Date.Now.Year, Date.Now.Month, Date.Now.Day, dtBackupStartValue.DateTime.Hour, dtBackupStartValue.DateTime.Minute, 0)
    End Sub

End Class
