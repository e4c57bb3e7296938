Imports ZALLENIX.AutoBackupClass

''' <summary>
''' The plan file as the settings dialog edits it: four plans, fields set from the plan panel,
''' controllers assigned and removed, then written and read by a new instance.
''' </summary>
Public Class BackupParameterClassTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own folder named with a fresh GUID, so runs never share a plan file;
    ''' nothing here creates the folder, so the File.Exists check expects the BackupParameterClass
    ''' constructor to create both folder and file.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "BackupParameterTests_" & Guid.NewGuid().ToString("N"))

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deletes recursively and only if the folder exists, so Dispose also works when nothing
        ' was written.
        If Directory.Exists(m_Folder) Then Directory.Delete(m_Folder, True)
    End Sub

    <Fact>
    Public Sub CreatesSavesAndReloadsPlansWithControllers()
        Dim file As String = Path.Combine(m_Folder, "AutoBackupParameters.xml")
        ' The second argument is the number of plans; the assert below expects exactly that many
        ' entries in AutoBackupSettings.
        Dim para As New BackupParameterClass(file, 4)
        Assert.True(IO.File.Exists(file))
        Assert.Equal(4, para.AutoBackupSettings.Length)

        para.SetPlanIdx(1) = 1
        para.SetPlanName(1) = "Woche"
        para.SetPlanPeriode(1) = 7D
        para.SetPlanDestPath(1) = Path.Combine(m_Folder, "Backup")
        para.SetPlanDestPathInfo(1) = 5
        para.SetStartTime(1, New TimeSpan(2, 30, 0))
        para.AddController(1, "C1", "127.0.0.1")
        para.AddController(1, "C2", "127.0.0.2")
        ' C1 is removed from plan 1; the next call passes -1 as the plan, and the reload expects
        ' C2 as the only controller left in plan 1.
        para.DeleteController(1, "C1", "127.0.0.1")
        para.DeleteController(-1, "C2", "127.0.0.2")
        para.WriteParameterXmlFile()

        ' A new instance reads the file from disk, so the checks see only what
        ' WriteParameterXmlFile stored.
        Dim plan As stAutoBackupData = New BackupParameterClass(file, 4).AutoBackupSettings(1)
        Assert.Equal("Woche", plan.PlanName)
        Assert.Equal(7, plan.PlanInterval)
        Assert.Equal(Path.Combine(m_Folder, "Backup"), plan.DestinationPath)
        Assert.Equal(5, plan.Format)
        Assert.Equal(New TimeSpan(2, 30, 0), plan.StartTime)
        Assert.Equal("C2", Assert.Single(plan.Controllers).Name)
    End Sub

End Class
