Imports ZALLENIX.AutoBackupClass

''' <summary>
''' The backup service's side (master, creates the shared memory) and the program's side
''' (ProRemoteClient, opens it) in one process.
''' </summary>
Public Class SharedMemoryClassTests

    <Fact>
    Public Sub MasterAndClientSeeEachOthersChanges()
        Dim master As New SharedMemoryClass(enProcessTyp.enProcessMaster)
        Dim client As New SharedMemoryClass(enProcessTyp.ProRemoteClient)
        Dim changed As Boolean = False
        AddHandler client.OnSharedMemoryChanged, Sub(ByRef sm As SharedMemoryClass) changed = True
        ' The memory may outlive a former run, so the new values are taken from what it holds.
        Dim plan As Integer = master.BackupPlanNoActive + 1
        Dim editMode As Boolean = Not master.ParameterEditMode

        master.BackupPlanNoActive = plan
        Threading.Thread.Sleep(1500)
        Assert.True(changed)
        Assert.Equal(plan, client.BackupPlanNoActive)

        client.ParameterEditMode = editMode
        Threading.Thread.Sleep(1500)
        Assert.Equal(editMode, master.ParameterEditMode)
    End Sub

    <Fact>
    Public Sub SetterKeepsFieldTheOtherSideWroteSinceItsLastPoll()
        Dim master As New SharedMemoryClass(enProcessTyp.enProcessMaster)
        Dim client As New SharedMemoryClass(enProcessTyp.ProRemoteClient)
        Dim plan As Integer = master.BackupPlanNoActive + 1
        Dim testPlan As Integer = client.TestPlanNo + 1

        ' The client writes before its next poll has read the master's change.
        master.BackupPlanNoActive = plan
        client.TestPlanNo = testPlan
        Threading.Thread.Sleep(1500)
        Assert.Equal(plan, master.BackupPlanNoActive)
        Assert.Equal(plan, client.BackupPlanNoActive)
        Assert.Equal(testPlan, master.TestPlanNo)
    End Sub

End Class
