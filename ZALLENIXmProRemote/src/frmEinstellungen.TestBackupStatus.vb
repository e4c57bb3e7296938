' Shows the result of a plan test backup in the status bar and then unlocks the form again.
' UpdateTestBackupStatus reads TestBackupPlanState from m_SharedMemory and sets the matching
' translated text. It then re-enables OK, Cancel and the test buttons of all four backup plans,
' and clears m_TestBackupActivated.
Imports ZALLENIX.WelvaLia

Partial Public Class frmEinstellungen
    Inherits System.Windows.Forms.Form

    Private Delegate Sub dlgSharedMemoryClassOnSharedMemoryChanged(ByRef SharedMemory As AutoBackupClass.SharedMemoryClass)

#Region "GUI-Update"
    Private Sub UpdateTestBackupStatus()
        Try
            If Not IsNothing(m_SharedMemory) Then
                ' If the state is none of the three handled values, or m_SharedMemory is Nothing,
                ' the status text is left as it was, but the buttons are still re-enabled below.
                If m_SharedMemory.TestBackupPlanState = AutoBackupClass.SharedMemoryClass.BackupStatusEnum.NotSucceeded Then
                    StatusBarPlanBackupState.Text = m_ZallenixTranslate.TranslateText("ParameterBackupNotSucceeded", "")
                ElseIf m_SharedMemory.TestBackupPlanState = AutoBackupClass.SharedMemoryClass.BackupStatusEnum.PartiallySucceeded Then
                    StatusBarPlanBackupState.Text = m_ZallenixTranslate.TranslateText("ParameterBackupPartiallySucceeded", "")
                ElseIf m_SharedMemory.TestBackupPlanState = AutoBackupClass.SharedMemoryClass.BackupStatusEnum.Succeeded Then
                    StatusBarPlanBackupState.Text = m_ZallenixTranslate.TranslateText("ParameterBackupSucceeded", "")
                End If
            End If
            btnOK.Enabled = True
            btnCancel.Enabled = True
            UcBackupPlan1.btnTest.Enabled = True
            UcBackupPlan2.btnTest.Enabled = True
            UcBackupPlan3.btnTest.Enabled = True
            UcBackupPlan4.btnTest.Enabled = True
            ' Clearing the flag together with re-enabling the buttons marks that no test backup is
            ' pending any more.
            m_TestBackupActivated = False
            StatusBarPlanBackupState.Refresh()
        Catch ex As Exception
            ' Errors are logged and shown, and the buttons stay in whatever state they had
            ' reached.
            m_log.Log(ex, ZALLENIX.ZallenixLib.LogLevelEnum.Exception, "")
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub
#End Region

#Region "Events"
    Private Sub UcBackupPlan1_Load(sender As Object, e As EventArgs) Handles UcBackupPlan1.Load
    End Sub
#End Region


End Class
