Namespace W7MPCL
    Public Class Shutdown

        ''' <summary>
        ''' The ExitWindowsEx flags of each way to end the session; the negative values are the
        ''' actions that ExitWindows hands to other calls.
        ''' </summary>
        Public Enum RestartOptions
            Logoff = 0
            Shutdown = 1
            Reboot = 2
            ''' <summary>
            ''' Restart is an alias of Reboot, HybridShut of HybridShutdown and Suspend of Sleep.
            ''' Because each alias has the same value, the Select Case in ExitWindows treats the two
            ''' names alike.
            ''' </summary>
            Restart = 2
            ForcedShutdown = 5
            ForcedReboot = 6
            PowerOff = 8
            ''' <summary>
            ''' This is EWX_SHUTDOWN (1) combined with EWX_HYBRID_SHUTDOWN (&amp;H400000).
            ''' </summary>
            HybridShutdown = &H400001
            HybridShut = &H400001
            ''' <summary>
            ''' The negative values never reach ExitWindowsEx, because ExitWindows sends
            ''' SwitchUsers, Sleep and Hibernate to other calls before its Case Else.
            ''' </summary>
            SwitchUsers = -1
            Sleep = -2
            Suspend = -2
            Hibernate = -3
        End Enum

        ''' <summary>
        ''' When force is set this flag is ORed into the option: Logoff 0 gives &amp;H10, Shutdown 1
        ''' gives &amp;H11 and PowerOff 8 gives &amp;H18, as the tests expect.
        ''' </summary>
        Private Const EWX_FORCEIFHUNG As Integer = &H10
        Private Const TOKEN_ADJUST_PRIVILEGES As Integer = &H20
        Private Const TOKEN_QUERY As Integer = &H8
        Private Const SE_PRIVILEGE_ENABLED As Integer = &H2

        ''' <summary>
        ''' Pack 1 keeps this structure at 16 bytes (4 + 8 + 4) with the LUID at offset 4, as in a
        ''' TOKEN_PRIVILEGES holding one LUID_AND_ATTRIBUTES. Natural alignment would move the Long
        ''' to offset 8.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure TokenPrivileges
            Public PrivilegeCount As Integer
            Public Luid As Long
            Public Attributes As Integer
        End Structure

        Private Declare Function ExitWindowsEx Lib "user32" (ByVal flags As Integer, ByVal reason As Integer) As Boolean
        Private Declare Function LockWorkStation Lib "user32" () As Boolean
        ''' <summary>
        ''' U1 marshals each flag as the one-byte BOOLEAN that SetSuspendState takes.
        ''' </summary>
        Private Declare Function SetSuspendState Lib "powrprof" (<MarshalAs(UnmanagedType.U1)> ByVal hibernate As Boolean, <MarshalAs(UnmanagedType.U1)> ByVal forceCritical As Boolean, <MarshalAs(UnmanagedType.U1)> ByVal disableWakeEvent As Boolean) As Boolean
        Private Declare Function WTSDisconnectSession Lib "wtsapi32" (ByVal server As IntPtr, ByVal sessionId As Integer, ByVal wait As Boolean) As Boolean
        Private Declare Function OpenProcessToken Lib "advapi32" (ByVal process As IntPtr, ByVal desiredAccess As Integer, ByRef token As IntPtr) As Boolean
        ''' <summary>
        ''' The Ansi declaration and the A alias send the privilege name as an 8-bit string.
        ''' </summary>
        Private Declare Ansi Function LookupPrivilegeValue Lib "advapi32" Alias "LookupPrivilegeValueA" (<MarshalAs(UnmanagedType.LPStr)> ByVal systemName As String, ByVal name As String, ByRef luid As Long) As Boolean
        Private Declare Function AdjustTokenPrivileges Lib "advapi32" (ByVal token As IntPtr, ByVal disableAll As Boolean, ByRef newState As TokenPrivileges, ByVal bufferLength As Integer, ByVal previousState As IntPtr, ByVal returnLength As IntPtr) As Boolean

        ''' <summary>
        ''' Force ends the programs that do not answer; the Forced options end every program.
        ''' </summary>
        Public Shared Sub ExitWindows(ByVal how As RestartOptions, ByVal force As Boolean)
            Select Case how
                Case RestartOptions.SwitchUsers
                    ' -1 is WTS_CURRENT_SESSION on the local server.
                    WTSDisconnectSession(IntPtr.Zero, -1, False)
                Case RestartOptions.Sleep
                    ' The first argument picks sleep (False) or hibernate (True), and the caller's
                    ' force flag is passed as forceCritical. The test expects "suspend" to give
                    ' "hibernate 0 force 1".
                    SetSuspendState(False, force, False)
                Case RestartOptions.Hibernate
                    SetSuspendState(True, force, False)
                Case Else
                    ' The shutdown privilege is enabled before every ExitWindowsEx call, Logoff
                    ' included.
                    EnableShutdownPrivilege()
                    ' Example: Reboot with force is 2 Or &H10 = &H12. The Forced options already
                    ' carry EWX_FORCE (5 = 1 Or 4, 6 = 2 Or 4). The reason code is always 0.
                    ExitWindowsEx(how Or If(force, EWX_FORCEIFHUNG, 0), 0)
            End Select
        End Sub

        Public Shared Sub LockSystem()
            LockWorkStation()
        End Sub

        ''' <summary>
        ''' Windows refuses to end the session or shut down unless the process has enabled its
        ''' shutdown privilege.
        ''' </summary>
        Friend Shared Sub EnableShutdownPrivilege()
            Dim token As IntPtr
            ' PrivilegeCount is 1 because the structure holds a single LUID, and
            ' SE_PRIVILEGE_ENABLED asks for that privilege to be turned on.
            Dim privileges As New TokenPrivileges With {.PrivilegeCount = 1, .Attributes = SE_PRIVILEGE_ENABLED}
            OpenProcessToken(Process.GetCurrentProcess.Handle, TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY, token)
            ' A Nothing system name looks the privilege up on the local computer. The LUID is
            ' written straight into the structure's field through ByRef.
            LookupPrivilegeValue(Nothing, "SeShutdownPrivilege", privileges.Luid)
            ' With disableAll False only the listed privilege changes. The zero buffer length and
            ' null pointers mean the previous state is not returned.
            AdjustTokenPrivileges(token, False, privileges, 0, IntPtr.Zero, IntPtr.Zero)
        End Sub
    End Class

    Public Class Countdown
        ''' <summary>
        ''' This is a delay in seconds. Set it before SetShutdownComputer, which reads it at call
        ''' time.
        ''' </summary>
        Public Shared intComputerShutdownDelay As Integer

        Private Declare Ansi Function InitiateSystemShutdownEx Lib "advapi32" Alias "InitiateSystemShutdownExA" (<MarshalAs(UnmanagedType.LPStr)> ByVal machineName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal message As String, ByVal timeout As Integer, ByVal forceAppsClosed As Boolean, ByVal rebootAfterShutdown As Boolean, ByVal reason As Integer) As Boolean

        ''' <summary>
        ''' Asks Windows to shut this computer down after intComputerShutdownDelay seconds.
        ''' </summary>
        Public Shared Sub SetShutdownComputer()
            Shutdown.EnableShutdownPrivilege()
            ' Nothing for the machine name means the local computer, and there is no message. With
            ' both flags False, the call is a plain shutdown without reboot once the delay passes.
            ' The test expects "(null) 45 force 0 reboot 0" for a delay of 45.
            InitiateSystemShutdownEx(Nothing, Nothing, intComputerShutdownDelay, False, False, 0)
        End Sub
    End Class

    Public Class SystemRestore
        ''' <summary>
        ''' This is a WMI moniker for the SystemRestore class in the root\default namespace of the
        ''' local machine (".").
        ''' </summary>
        Private Const WmiSystemRestore As String = "winmgmts:\\.\root\default:SystemRestore"

        ''' <summary>
        ''' WMI's SystemRestore methods answer 0 on success; a failure to reach WMI gives False.
        ''' </summary>
        Public Shared Function EnableSRForPartition(ByVal enable As Boolean, ByVal drive As String) As Boolean
            Try
                ' GetObject binds the moniker through COM, so Enable, Disable and
                ' CreateRestorePoint below are resolved late, at run time.
                Dim restore As Object = GetObject(WmiSystemRestore)
                Return If(enable, restore.Enable(drive), restore.Disable(drive)) = 0
            Catch ex As Exception
                ' Every exception, including WMI being absent or a late-bound call failing, gives
                ' the same False as a non-zero result.
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 12 is the restore point type (MODIFY_SETTINGS) and 100 the event type (BEGIN_SYSTEM_CHANGE).
        ''' </summary>
        Public Shared Function CreateSystemPoint(ByVal name As String) As Boolean
            Try
                ' The arguments are description, restore point type and event type, in the order
                ' of WMI's CreateRestorePoint.
                Return GetObject(WmiSystemRestore).CreateRestorePoint(name, 12, 100) = 0
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
End Namespace
