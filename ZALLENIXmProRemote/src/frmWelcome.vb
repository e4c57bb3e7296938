Public NotInheritable Class frmWelcome

    ''' <summary>
    ''' Falls back to the assembly name when no title is set. Any error is shown in a message box
    ''' instead of propagating from Load.
    ''' </summary>
    Private Sub frmWelcome_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' Titel in der Form "Info <Anwendungstitel>" einrichten.
            If My.Application.Info.Title <> "" Then
                ApplicationTitle.Text = My.Application.Info.Title
            Else
                ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
            End If

            Version.Text = My.Application.Info.Version.ToString

            Copyright.Text = My.Application.Info.Copyright

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

End Class
