''' <summary>
''' Declares the ucOpcInfo class, which defines no members or code in this body.
''' </summary>
Public Class ucOpcInfo
End Class
