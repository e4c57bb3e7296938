' Builds the settings form. It stores the translator and the log, and hands the translator to the
' four backup-plan controls. It then loads the auto-backup parameters from an XML file in the
' shared documents folder. When the caller reports the backup service as running, it also opens
' shared memory as the client process and switches it into parameter edit mode. Load errors are
' shown to the user and logged instead of thrown, so the form is still created.
Imports System.Data.OleDb
Imports CssLicensing
Imports System.ServiceProcess
Partial Public Class frmEinstellungen
    Inherits System.Windows.Forms.Form

    Private WithEvents cbAutoClose As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Private WithEvents cbAutoLoad As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Private WithEvents UltraGroupBox5 As Infragistics.Win.Misc.UltraGroupBox
    Private WithEvents cbAllowExcelExport As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Private WithEvents cbAllowSWUpdate As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Private WithEvents txtSoftwareRefreshTime As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Private WithEvents UltraLabel11 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents UltraLabel13 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents txtBackupDest As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Private WithEvents lblPathExample As Infragistics.Win.Misc.UltraLabel
    Private WithEvents cbTime As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Private WithEvents cbDate As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Private WithEvents cbIpAddress As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Private WithEvents cbControllerName As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Private WithEvents UltraLabel14 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents txtSoftwareSource As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Private WithEvents UltraLabel17 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents TreeBackup As Infragistics.Win.UltraWinTree.UltraTree
    Private WithEvents UltraGroupBox7 As Infragistics.Win.Misc.UltraGroupBox
    Private WithEvents cbAllowParameterBackup As Infragistics.Win.UltraWinEditors.UltraCheckEditor


    Private WithEvents m_AutoBackupPara As AutoBackupClass.BackupParameterClass

    Private WithEvents m_SharedMemory As AutoBackupClass.SharedMemoryClass

    ''' <summary>
    ''' Both paths are built at construction from the common documents folder, the application's
    ''' company name and a fixed subfolder, so every user on the machine reads the same parameter
    ''' and status files.
    ''' </summary>
    Private m_ParaFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\" + My.Application.Info.CompanyName + "\mProRemote Professional\AutoBackupParameters.xml"
    Private m_ResultFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\" + My.Application.Info.CompanyName + "\mProRemote Professional\AutoBackupStatus.xml"

    Private m_AktuellerRadioButtonBackup As Integer = -1

    Private m_TestBackupActivated As Boolean = False

    Private m_LicenseManager As New MimevexLicenseManager

    Public Sub New(ByRef log As ZallenixLib.LogBuch, ByRef translator As ZallenixTranslate, backupState As ServiceControllerStatus)

        ' The translator is stored before InitializeComponent runs, so it is already set while the
        ' designer code executes.
        Me.m_ZallenixTranslate = translator
        InitializeComponent()

        m_log = log

        '-------------------------------------
        ' Init Tab-Backup
        UcBackupPlan1.ZallenixTranslateClass = translator
        UcBackupPlan2.ZallenixTranslateClass = translator
        UcBackupPlan3.ZallenixTranslateClass = translator
        UcBackupPlan4.ZallenixTranslateClass = translator
        ' The service state comes from the caller and is not queried here, so it reflects the
        ' service as it was when the caller checked it.
        m_BackupServiceState = backupState
        Try
            m_AutoBackupPara = New AutoBackupClass.BackupParameterClass(m_ParaFile, 4)
            ' Shared memory is opened only for a running service; otherwise m_SharedMemory stays
            ' Nothing, and later code must allow for that.
            If backupState = ServiceControllerStatus.Running Then
                m_SharedMemory = New AutoBackupClass.SharedMemoryClass(AutoBackupClass.enProcessTyp.ProRemoteClient)
                m_SharedMemory.ParameterEditMode = True
            End If
        Catch ex As Exception
            MsgBox(String.Format(m_ZallenixTranslate.TranslateText("AutoBackupClassLoadError", "AutoBackupClass Load Error"), _
                                     m_ParaFile, ex.Message), MsgBoxStyle.Exclamation)
            m_log.Log(ex.ToString, ZallenixLib.LogLevelEnum.Error, "")
        End Try

    End Sub

End Class
