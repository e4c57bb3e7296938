Option Strict On
Option Explicit On

'''<summary>
'''  Typed access to the Strings resources (Strings.resx and its culture files), limited to the
'''  entries the code reads by name. The other keys are read through ResourceManager.GetString.
'''</summary>
Friend Class Strings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                resourceMan = New Global.System.Resources.ResourceManager("ZALLENIX.mProRemote.Strings", GetType(Strings).Assembly)
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Format string with {0} = the file name.
    '''</summary>
    Friend Shared ReadOnly Property Cannot_load_0() As String
        Get
            Return ResourceManager.GetString("Cannot_load_0")
        End Get
    End Property

    Friend Shared ReadOnly Property Deleting_unusable_file() As String
        Get
            Return ResourceManager.GetString("Deleting_unusable_file")
        End Get
    End Property
End Class
