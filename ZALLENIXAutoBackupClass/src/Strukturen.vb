''' <summary>
''' Declares backup-state and process-type enumerations and the structures describing an automatic
''' backup plan and its controllers. Both enumerations exist twice, at namespace level and inside
''' the enums module, with different members and partly different values. A plan's Controllers array
''' is grown and shrunk in place, and two controllers count as the same when either their IP address
''' or their name matches.
''' </summary>
Public Enum enParameterBackupState
    Deaktiviert = -1
    Unbekannt = 0
    Ok = 1
    ''' <summary>
    ''' Alias: NoError and Ok are both 1.
    ''' </summary>
    NoError = Ok
    Nok = 2
    NokFolderFormatError = 3
    NokTcpError = 4
    NokHdError = 5
    NokUserAbort = 6
    NokException = 7
End Enum

Public Enum enProcessTyp
    enProcessNotSet = 0
    enProcessMaster
    enProcessSlave
    ProRemoteClient = enProcessSlave
End Enum

Public Module enums
    ''' <summary>
    ''' Values run -1 to 4, so numbers differ in meaning from the namespace-level enum: 3 is an HD
    ''' error here but a folder-format error there.
    ''' </summary>
    Public Enum enParameterBackupState
        enParameterBackupNotRunning = -1
        enParameterBackupUnknown
        enParameterBackupOK
        enParameterBackupNOK
        enParamaterBackupHdError
        enParameterBackupTcpError
    End Enum

    Public Enum enProcessTyp
        enProcessNotSet = 0
        enProcessMaster
        enProcessSlave
    End Enum
End Module

Public Module Strukturen
    Public Structure stAutoBackupData
        Public Index As Integer
        Public PlanName As String
        Public PlanInterval As Integer
        Private m_StartTime As TimeSpan
        Public DestinationPath As String
        Public Format As Integer
        Public Controllers() As stControllerInfo

        Public Sub AddControllers(ByVal newController As stControllerInfo)
            Dim idx As Integer
            Dim found As Boolean = False
            If IsNothing(Controllers) = False Then
                For idx = 0 To Controllers.Length - 1
                    If Controllers(idx).IpAddress = newController.IpAddress Or Controllers(idx).Name = newController.Name Then
                        found = True
                        ' Pushing the loop variable past the end stops the search at the first
                        ' match.
                        idx = Controllers.Length
                    End If
                Next
                If found = False Then
                    ' Grows by one: with two entries the upper bound becomes 2, giving three
                    ' slots, and the new controller goes into the last one.
                    ReDim Preserve Controllers(Controllers.Length)
                End If
            Else
                ' The first controller creates a one-element array.
                ReDim Controllers(0)
            End If
            If IsNothing(Controllers) = False Then
                If found = False Then Controllers(Controllers.Length - 1) = newController
            End If
        End Sub
        Public Property StartTime() As TimeSpan
            Get
                Return m_StartTime
            End Get
            Set(ByVal value As TimeSpan)
                m_StartTime = value
            End Set
        End Property

        Public Sub DeleteControllers(ByVal controller As stControllerInfo)
            Dim idx As Integer
            Dim foundIdx As Integer = -1
            If IsNothing(Controllers) = False Then
                For idx = 0 To Controllers.Length - 1
                    If Controllers(idx).IpAddress = controller.IpAddress Or Controllers(idx).Name = controller.Name Then
                        foundIdx = idx
                        idx = Controllers.Length
                    End If
                Next
                ' Later entries move down one slot and the array shrinks by one; only the first
                ' match is removed. Removing the only entry leaves an empty array, not Nothing,
                ' which AddControllers then grows to one slot.
                If foundIdx <> -1 Then
                    For idx = foundIdx To Controllers.Length - 2
                        Controllers(idx).IpAddress = Controllers(idx + 1).IpAddress
                        Controllers(idx).Name = Controllers(idx + 1).Name
                    Next
                    ReDim Preserve Controllers(Controllers.Length - 2)
                End If
            End If
        End Sub
    End Structure

    Public Structure stControllerInfo
        Public Name As String
        Public IpAddress As String
    End Structure

End Module
