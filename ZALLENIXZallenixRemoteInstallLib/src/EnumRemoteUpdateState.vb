''' <summary>
''' States of a software update, in the order ZallenixRemoteInstall.Start works through them.
''' Aborted and ErrorOnSwUpdate end an update early.
''' </summary>
Public Enum EnumRemoteUpdateState
    WaitForStart
    ConnectToController
    CheckFreeSpaceForCptsw
    SendData
    CheckFreeSpaceForUnzip
    CreateBackup
    CheckingSoftwarePackage
    CheckingSoftwareVersion
    GeneratingInstallReport
    InstallPackage
    VerifyingInstallationProcess
    InstallCompleted
    Aborted
    ErrorOnSwUpdate
End Enum
