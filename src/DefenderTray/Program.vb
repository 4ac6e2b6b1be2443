' Command-line entry point. The first argument names an action and is matched case-insensitively
' against lower-cased enum names, and the argument count (1, 2 or 4) decides which set of actions
' applies. One-argument actions run directly. The others open a popup form, start a process, run a
' shell command, create a restore point or set a shutdown delay. Branches that open a form call
' Application.Run so the process stays alive after Show returns.
Imports W7MPCL
Imports W7MPCL.Shutdown
Imports W7MPCL.SystemRestore
Imports System.IO.Path
Imports System.Windows.Forms
Imports LaunchTaskCommand

Namespace DefenderTray
Module Program


    <STAThread()> _
    Sub Main(args() As String)
        ' Both calls must come before any window is created, so they run ahead of the dispatch.
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        ' Any other argument count, or a name that matches no case, falls through, and Main
        ' returns without doing anything.
        If args.Length = 1 Then
            Select Case args(0).ToLower
                Case Is = PublicEnum.EnumActionType.PowerOff.ToString.ToLower
                    ExitWindows(RestartOptions.PowerOff, True)
                Case Is = PublicEnum.EnumActionType.ExitWindows.ToString.ToLower
                    ExitWindows(RestartOptions.ShutDown, True)
                Case Is = PublicEnum.EnumActionType.Restart.ToString.ToLower
                    ExitWindows(RestartOptions.Reboot, True)
                Case Is = PublicEnum.EnumActionType.Logoff.ToString.ToLower
                    ExitWindows(RestartOptions.LogOff, True)
                Case Is = PublicEnum.EnumActionType.Hibernate.ToString.ToLower
                    ExitWindows(RestartOptions.Hibernate, True)
                Case Is = PublicEnum.EnumActionType.Suspend.ToString.ToLower
                    ExitWindows(RestartOptions.Suspend, True)
                Case Is = PublicEnum.EnumActionType.Lock.ToString.ToLower
                    LockSystem()
                ' ScreenSaver sends the monitor-off message, FreshDesktop starts the screen saver,
                ' and MonitorPower sends the mute app command.
                Case Is = PublicEnum.EnumActionType.ScreenSaver.ToString.ToLower
                    TurnOffMonitor()
                Case Is = PublicEnum.EnumActionType.CD_DoorOpen.ToString.ToLower
                    OpenCdDoor()
                Case Is = PublicEnum.EnumActionType.CD_DoorClose.ToString.ToLower
                    CloseCdDoor()
                Case Is = PublicEnum.EnumActionType.FreshDesktop.ToString.ToLower
                    StartScreenSaver()
                Case Is = PublicEnum.EnumActionType.MonitorPower.ToString.ToLower
                    SendAppCommand()
                Case Is = PublicEnum.EnumActionType.ShowDesktop.ToString.ToLower
                    TrayManager.InitializeTray()
                    ' With no main form, this loop keeps the tray running until Application.Exit
                    ' is called.
                    System.Windows.Forms.Application.Run()
            End Select

        ElseIf args.Length = 2 Then
            Select Case args(0).ToLower
                Case Is = PublicEnum.EnumActionType.PowerOff.ToString.ToLower, PublicEnum.EnumActionType.ExitWindows.ToString.ToLower, PublicEnum.EnumActionType.Restart.ToString.ToLower, PublicEnum.EnumActionType.Logoff.ToString.ToLower, PublicEnum.EnumActionType.Hibernate.ToString.ToLower,
                    PublicEnum.EnumActionType.Suspend.ToString.ToLower, PublicEnum.EnumActionType.Lock.ToString.ToLower
                    ' A non-numeric args(1) throws InvalidCastException, and a value above 32767
                    ' throws OverflowException; neither is caught.
                    Dim frmshtpp As New frmShutdownPopWindow(args(0), CType(args(1), Short))


                    frmshtpp.Show()
                    Application.Run()
                Case Is = PublicEnum.EnumActionType.ProgramOpen.ToString.ToLower, PublicEnum.EnumActionType.ProgramOpenOther.ToString.ToLower
                    Try
                        Process.Start(args(1))
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try
                Case Is = PublicEnum.EnumActionType.UseKeyboard.ToString.ToLower
                    RunShellCommand(args(1))
                Case Is = PublicEnum.EnumActionType.CreateSystemRestore.ToString.ToLower
                    If ElevationHelper.IsRunningAsAdministrator() Then
                        ' GetPathRoot turns "C:\Windows\system32" into "C:\", so System Restore is
                        ' enabled on the system drive. If that fails, no restore point is created.
                        If Not EnableSRForPartition(True, GetPathRoot(Environment.SystemDirectory)) Then Exit Select
                        CreateSystemPoint(args(1))
                    Else
                        ' The same two arguments are passed on to the relaunch.
                        ElevationHelper.RelaunchElevated(args(0), args(1))
                    End If
                Case Is = PublicEnum.EnumActionType.SetShutdownComputerDelayTimer.ToString.ToLower
                    ' A non-numeric delay throws here, before SetShutdownComputer is reached.
                    Countdown.intComputerShutdownDelay = CType(args(1), Integer)
                    Countdown.SetShutdownComputer()
            End Select
        ElseIf args.Length = 4 Then
            Select Case args(0).ToLower
                Case Is = PublicEnum.EnumActionType.Msgbox.ToString.ToLower
                    ' A non-integer args(1) throws here; args(2) and args(3) are passed to the
                    ' form unchanged.
                    Dim frm As New frmReminderPopWindow(CType(args(1), Integer), args(2), args(3))
                    frm.Show()
                    Application.Run()


            End Select
        End If
    End Sub
End Module
End Namespace
