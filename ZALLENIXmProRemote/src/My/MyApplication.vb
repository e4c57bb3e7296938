Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            ' Exceptions whose stack trace contains HideSplashScreen are swallowed without any
            ' message.
            If e.Exception.StackTrace.Contains("HideSplashScreen") Then
            Else
                MsgBox("Eine nicht behandelte Ausnahme ist aufgetreten!" & vbCrLf & "Software: " & System.Reflection.Assembly.GetExecutingAssembly().ToString() & vbCrLf & vbCrLf & e.Exception.ToString(), MsgBoxStyle.Critical)
            End If
        End Sub

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            Dim args As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = e.CommandLine
            Dim commandLine As String = ""
            For Each arg As String In args
                commandLine = commandLine & " " & arg
            Next
            ' Because the app is single-instance, a second launch's arguments reach the running
            ' main form, each prefixed by a space, e.g. "a","b" gives " a b", handed on as "a b".
            My.Forms.frmMain.LoadConnectionValues(commandLine.Trim)
        End Sub

    End Class

End Namespace
