' Restarts the running executable with elevation and checks whether the current Windows identity
' is in the built-in Administrators role. RelaunchElevated starts a new copy with the "runas" verb
' and ends the current process only if that start succeeds.
Namespace DefenderTray
Public Module ElevationHelper

    Sub RelaunchElevated(ByVal arguments As String, Optional ByVal extraArgument As String = "")
        Dim psi As New ProcessStartInfo()
        ' The "runas" verb only requests elevation through the shell, so shell execution must stay
        ' enabled.
        psi.UseShellExecute = True
        psi.WorkingDirectory = Environment.CurrentDirectory
        psi.FileName = Application.ExecutablePath

        ' The extra argument is quoted so spaces stay in one argument, e.g. "/x" plus C:\My Dir
        ' gives /x "C:\My Dir".
        If extraArgument <> "" Then
            arguments = arguments + " " + Chr(34) + extraArgument + Chr(34)
        End If

        psi.Arguments = arguments
        psi.Verb = "runas"
        Try
            Process.Start(psi)
        Catch ex As System.ComponentModel.Win32Exception
            ' Start failures, such as a declined elevation prompt, leave the current process
            ' running unchanged.
            Exit Sub
        End Try
        ' After a successful start, End terminates the process even if forms are still open.
        Application.[Exit]()
        Application.DoEvents()
        End
    End Sub

    Public Function IsRunningAsAdministrator() As Boolean
        Dim mCurrentWinIdentity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent
        Dim mUserPrincipal As System.Security.Principal.WindowsPrincipal = New System.Security.Principal.WindowsPrincipal(mCurrentWinIdentity)

        Return mUserPrincipal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
    End Function

End Module
End Namespace
