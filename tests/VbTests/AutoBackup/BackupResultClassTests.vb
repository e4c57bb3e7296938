Imports ZALLENIX.AutoBackupClass

''' <summary>
''' The backup record as the service writes it and the main window reads it.
''' </summary>
Public Class BackupResultClassTests
    Implements IDisposable

    ''' <summary>
    ''' A GUID-named folder per instance, created in the constructor and removed with its contents
    ''' in Dispose.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "BackupResultTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(m_Folder) Then Directory.Delete(m_Folder, True)
    End Sub

    <Fact>
    Public Sub RecordsRunsRefreshesDeletesOldAndReloads()
        Dim file As String = Path.Combine(m_Folder, "AutoBackupStatus.xml")
        Dim plan As New stAutoBackupData With {.Index = 0, .PlanName = "Nacht", .PlanInterval = 1, .DestinationPath = m_Folder, .Format = 1}
        plan.StartTime = New TimeSpan(2, 0, 0)
        ' Without a LogBuch every fault inside the class reaches the test.
        Dim result As New BackupResultClass(file)

        ' Forty days back, so DeleteOldBackupResults below is expected to drop this run; after the
        ' reload C3 has no time left.
        Dim oldStart As DateTime = Now.AddDays(-40)
        result.AddBackupRunToDatabase(plan, oldStart)
        result.AddControllerBackupInfo("127.0.0.3", "C3", oldStart, enParameterBackupState.Ok, 1)

        Dim start As DateTime = Now
        result.AddBackupRunToDatabase(plan, start)
        result.AddControllerBackupInfo("127.0.0.1", "C1", start, enParameterBackupState.NokTcpError, 1)
        result.AddControllerBackupInfo("127.0.0.2", "C2", start, enParameterBackupState.Ok, 1)
        ' Before the refresh, the state read back is the one just recorded for C1.
        Assert.Equal(enParameterBackupState.NokTcpError, result.GetLastControllerBackupState("127.0.0.1", "C1"))
        ' Sets C1's state for the run started at start to Ok; after saving and reloading, the same
        ' entry is read back as NoError.
        result.RefreshBackupInfo("127.0.0.1", "C1", start, enParameterBackupState.Ok)
        ' Before DeleteOldBackupResults runs, the old run and its C3 entry are still found.
        Assert.Equal(oldStart, result.GetLastHostBackupTime("127.0.0.3", "C3"))

        result.DeleteOldBackupResults()
        result.SaveResultXmlFile()

        ' A second instance reads the saved file, so the asserts check what SaveResultXmlFile
        ' wrote after the old run was removed.
        Dim reloaded As New BackupResultClass(file)
        Assert.Equal(enParameterBackupState.NoError, reloaded.GetLastControllerBackupState("127.0.0.1", "C1"))
        Assert.Equal(start, reloaded.GetLastHostBackupTime("127.0.0.1", "C1"))
        Assert.Equal(start, reloaded.GetLastBackupTime(plan))
        ' Nothing here is the default Date, so the C3 entry went away with the 40-day-old run.
        Assert.Equal(Nothing, reloaded.GetLastHostBackupTime("127.0.0.3", "C3"))
    End Sub

    <Fact>
    Public Sub RecordsRunsOfPlanAndStationWithApostrophe()
        Dim file As String = Path.Combine(m_Folder, "AutoBackupStatus.xml")
        ' Apostrophes in the plan name, destination path and, below, the station name; lookups by
        ' these values must still find their entries.
        Dim plan As New stAutoBackupData With {.Index = 1, .PlanName = "Werner's Plan", .PlanInterval = 7, .DestinationPath = Path.Combine(m_Folder, "Halle 3's Sicherung"), .Format = 0}
        plan.StartTime = New TimeSpan(22, 30, 0)
        Dim result As New BackupResultClass(file)

        Dim first As DateTime = Now.AddDays(-7)
        result.AddBackupRunToDatabase(plan, first)
        ' The same station in two runs seven days apart; the later run time and its NokHdError
        ' state are expected to be returned.
        result.AddControllerBackupInfo("127.0.0.1", "Fraese 'Nord'", first, enParameterBackupState.Ok, 7)
        Dim second As DateTime = Now
        result.AddBackupRunToDatabase(plan, second)
        result.AddControllerBackupInfo("127.0.0.1", "Fraese 'Nord'", second, enParameterBackupState.NokHdError, 7)

        Assert.Equal(second, result.GetLastBackupTime(plan))
        Assert.Equal(enParameterBackupState.NokHdError, result.GetLastControllerBackupState("127.0.0.1", "Fraese 'Nord'"))
    End Sub

End Class
