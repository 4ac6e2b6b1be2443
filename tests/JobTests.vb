Imports Microsoft.Win32
Imports W7MPCL

Public Class JobTests
    ''' <summary>
    ''' The popup windows place themselves in the bottom-right corner of the working area, so
    ''' ClickBottomRight turns an offset inside this 258 x 175 size into screen coordinates.
    ''' </summary>
    Private Shared ReadOnly PopupSize As New Size(258, 175)

    ''' <summary>Each one-word command makes its Windows call.</summary>
    <Theory>
    <InlineData("App.exe", "poweroff", "ExitWindowsEx 0x18 0")>
    <InlineData("App.exe", "exitwindows", "ExitWindowsEx 0x11 0")>
    <InlineData("App.exe", "Restart", "ExitWindowsEx 0x12 0")>
    <InlineData("App.exe", "logoff", "ExitWindowsEx 0x10 0")>
    <InlineData("App.exe", "hibernate", "SetSuspendState hibernate 1 force 1")>
    <InlineData("App.exe", "suspend", "SetSuspendState hibernate 0 force 1")>
    <InlineData("App.exe", "lock", "LockWorkStation")>
    <InlineData("App.exe", "screensaver", "SendMessageA 0xffffffffffffffff 0x112 0xf170 0x2")>
    <InlineData("App.exe", "freshdesktop", "GetDesktopWindow" & vbLf & "SendMessageA 0x10010 0x112 0xf140 0")>
    <InlineData("App.exe", "monitorpower", " 0x319 ")>
    <InlineData("App.exe", "cd_dooropen", "mciSendStringA Set CDAudio Door Open")>
    <InlineData("App.exe", "cd_doorclose", "mciSendStringA Set CDAudio Door Closed")>
    <InlineData("LaunchTaskCommand.exe", "signout", "ExitWindowsEx 0x10 0")>
    <InlineData("LaunchTaskCommand.exe", "shutdown", "ExitWindowsEx 0x11 0")>
    <InlineData("LaunchTaskCommand.exe", "restart", "ExitWindowsEx 0x12 0")>
    <InlineData("LaunchTaskCommand.exe", "morepoweroff", "ExitWindowsEx 0x18 0")>
    <InlineData("LaunchTaskCommand.exe", "quickshutdown", "ExitWindowsEx 0x15 0")>
    <InlineData("LaunchTaskCommand.exe", "quickreboot", "ExitWindowsEx 0x16 0")>
    <InlineData("LaunchTaskCommand.exe", "locksys", "LockWorkStation")>
    <InlineData("LaunchTaskCommand.exe", "closemonitor", "SendMessageA 0xffffffffffffffff 0x112 0xf170 0x2")>
    <InlineData("LaunchTaskCommand.exe", "runsreensaver", "GetDesktopWindow" & vbLf & "SendMessageA 0x10010 0x112 0xf140 0")>
    <InlineData("LaunchTaskCommand.exe", "mutevolume", " 0x319 ")>
    <InlineData("LaunchTaskCommand.exe", "opencddoor", "mciSendStringA Set CDAudio Door Open")>
    <InlineData("LaunchTaskCommand.exe", "closecddoor", "mciSendStringA Set CDAudio Door Closed")>
    Sub OneWordCommandMakesItsWindowsCall(exe As String, word As String, expected As String)
        ' Finish throws a TimeoutException, with the program's stderr, if the process has not
        ' ended within 30 s.
        Dim run As JobRun = New JobRun(exe, word).Finish()
        Assert.Equal(0, run.ExitCode)
        ' Contains lets other recorded calls come before or after the expected one. The
        ' monitorpower and mutevolume rows check only the " 0x319 " fragment of a line.
        Assert.Contains(expected, run.Calls)
        ' Every ExitWindowsEx row also requires that the shutdown privilege was enabled: count 1
        ' and attributes 0x2 match the TokenPrivileges that EnableShutdownPrivilege builds.
        If expected.StartsWith("ExitWindowsEx") Then Assert.Contains("AdjustTokenPrivileges 0x2a0 count 1 luid 19 attributes 0x2", run.Calls)
    End Sub

    ''' <summary>At zero the countdown does what the same one-word command does.</summary>
    <Theory>
    <InlineData("App.exe", "poweroff")>
    <InlineData("App.exe", "exitwindows")>
    <InlineData("App.exe", "restart")>
    <InlineData("App.exe", "logoff")>
    <InlineData("App.exe", "hibernate")>
    <InlineData("App.exe", "suspend")>
    <InlineData("App.exe", "lock")>
    <InlineData("LaunchTaskCommand.exe", "quickshutdown")>
    <InlineData("LaunchTaskCommand.exe", "quickreboot")>
    <InlineData("LaunchTaskCommand.exe", "shutdown")>
    <InlineData("LaunchTaskCommand.exe", "restart")>
    <InlineData("LaunchTaskCommand.exe", "locksys")>
    <InlineData("LaunchTaskCommand.exe", "morepoweroff")>
    <InlineData("LaunchTaskCommand.exe", "signout")>
    Sub CountdownEndsWithTheOneWordAction(exe As String, word As String)
        Dim now As JobRun = New JobRun(exe, word).Finish()
        ' The same word runs once at once and once with a 1-second countdown. A countdown of 1
        ' reaches zero on the first tick.
        Dim counted As JobRun = New JobRun(exe, word, "1").Finish()
        Assert.Equal(0, counted.ExitCode)
        ' This guard stops two runs that both did nothing from passing the equality below.
        Assert.NotEqual("", now.Calls)
        Assert.Equal(now.Calls, counted.Calls)
    End Sub

    ''' <summary>The cancel label ends the process before zero, with no action.</summary>
    <Fact>
    Sub CountdownCancelEndsWithNoAction()
        ' The 8-second countdown leaves the popup on screen for the click 3 s later.
        Dim run As New JobRun("App.exe", "restart", "8")
        Thread.Sleep(3000)
        ' The point (135, 155) falls on the cancel label near the bottom of the popup.
        JobRun.ClickBottomRight(PopupSize, 135, 155)
        ' The program must end within 2 s of the click, well before the count could reach zero, so
        ' only the cancel can have ended it.
        run.Finish(2)
        ' An empty log means not even the privilege call was made.
        Assert.Equal("", run.Calls)
    End Sub

    ''' <summary>The countdown's close button and the "I know" label hide the popup; the action still comes.</summary>
    <Theory>
    <InlineData(245, 12)>
    <InlineData(200, 155)>
    Sub CountdownHiddenStillActsAtZero(x As Integer, y As Integer)
        Dim run As New JobRun("App.exe", "restart", "5")
        Thread.Sleep(3000)
        JobRun.ClickBottomRight(PopupSize, x, y)
        Thread.Sleep(300)
        ' Hiding the popup must not end the process: 300 ms after the click it is still running.
        Assert.False(run.HasEnded)
        run.Finish()
        ' &H12 is Reboot (2) ORed with EWX_FORCEIFHUNG (&H10).
        Assert.Contains("ExitWindowsEx 0x12 0", run.Calls)
    End Sub

    ''' <summary>The tray icon with its tooltip and menu, kept up by the program's message loop.</summary>
    <Fact>
    Sub TrayShowsIconAndMenu()
        Dim run As New JobRun("App.exe", "showdesktop")
        ' The assertions read the TrayManager of the test's own process, built here. The started
        ' program is only checked to stay alive.
        DefenderTray.TrayManager.InitializeTray()
        Try
            Assert.Equal("Windows Defender Status Manager - App", DefenderTray.TrayManager.Notifier.Text)
            Assert.Equal({"Open Windows Defender", "", "Exit"}, DefenderTray.TrayManager.TrayMenu.Items.Cast(Of ToolStripItem).Select(Function(item) item.Text))
            Assert.Equal(32, DefenderTray.TrayManager.Notifier.Icon.Width)
            Thread.Sleep(2000)
            ' Passing the stderr text as the message shows why the program ended if it did.
            Assert.False(run.HasEnded, run.Errors)
        Finally
            ' Hiding the icon before killing the program keeps a dead icon from staying in the
            ' tray after the test.
            DefenderTray.TrayManager.Notifier.Visible = False
            run.Kill()
        End Try
    End Sub

    ''' <summary>The path is started with its shell handler.</summary>
    <Theory>
    <InlineData("App.exe", "programopen")>
    <InlineData("App.exe", "programopenother")>
    <InlineData("LaunchTaskCommand.exe", "remindfile")>
    <InlineData("LaunchTaskCommand.exe", "remindurl")>
    Sub OpenStartsThePath(exe As String, word As String)
        Dim marker As String = Path.GetTempFileName()
        ' GetTempFileName creates the file. Deleting it leaves a unique path that can only
        ' reappear when the script runs.
        File.Delete(marker)
        Dim script As String = marker & ".sh"
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "touch " & marker & vbLf)
        ' The script needs the executable bit before the shell handler can start it.
        Process.Start("chmod", "+x " & script).WaitForExit()
        Assert.Equal(0, New JobRun(exe, word, script).Finish().ExitCode)
        ' The polling allows up to 5 s, because the started script may still be running after the
        ' program has exited.
        Assert.True(SpinWait.SpinUntil(Function() File.Exists(marker), 5000))
    End Sub

    ''' <summary>The usekeyboard command line runs.</summary>
    <Fact>
    Sub UseKeyboardRunsTheCommandLine()
        Dim marker As String = Path.GetTempFileName()
        File.Delete(marker)
        ' The whole command line goes as one argument, since JobRun quotes each argument on its
        ' own.
        Assert.Equal(0, New JobRun("App.exe", "usekeyboard", "touch " & marker).Finish().ExitCode)
        Assert.True(SpinWait.SpinUntil(Function() File.Exists(marker), 5000))
    End Sub

    ''' <summary>
    ''' Root is administrator, so the restore point is made at once; Mono's empty system
    ''' folder stops it at the system drive's root, before WMI.
    ''' </summary>
    <Fact>
    Sub CreateSystemRestoreAsAdministratorLooksForTheSystemDrive()
        Dim run As JobRun = New JobRun("App.exe", "createsystemrestore", "before update").Finish()
        ' Only the stderr text is checked, since the run ends on an exception naming GetPathRoot.
        Assert.Contains("GetPathRoot", run.Errors)
    End Sub

    ''' <summary>As administrator the point is asked of WMI, which Mono lacks: no relaunch, no error.</summary>
    <Fact>
    Sub MakeSystemPointAsAdministratorEndsQuietly()
        Dim run As JobRun = New JobRun("LaunchTaskCommand.exe", "makesystempoint", "before update").Finish(10)
        Assert.Equal(0, run.ExitCode)
        ' Mono's X locale warning is removed, and any other stderr output fails the test.
        Assert.Equal("", run.Errors.Replace("Could not set X locale modifiers", "").Trim())
    End Sub

    ''' <summary>The computer's shutdown is scheduled N seconds ahead.</summary>
    <Fact>
    Sub DelayTimerSchedulesTheShutdown()
        Dim run As JobRun = New JobRun("App.exe", "setshutdowncomputerdelaytimer", "45").Finish()
        Assert.Contains("AdjustTokenPrivileges", run.Calls)
        ' The argument 45 reaches InitiateSystemShutdownEx unchanged as the delay.
        Assert.Contains("InitiateSystemShutdownExA (null) 45 force 0 reboot 0", run.Calls)
    End Sub

    ''' <summary>
    ''' The msgbox reminder closes itself and ends the process; it plays the given file, the
    ''' built-in silent CLOCK_CH where that file is missing, and nothing for an empty argument.
    ''' </summary>
    <Theory>
    <InlineData("given")>
    <InlineData("missing")>
    <InlineData("")>
    Sub MsgboxClosesAndPlaysItsSound(sound As String)
        ' The .wav name stays missing unless WriteTone creates it, which gives the "missing" row a
        ' file that does not exist.
        Dim soundFile As String = Path.GetTempFileName() & ".wav"
        If sound = "given" Then WriteTone(soundFile)
        ' The arguments are a 2-second timeout, the text and the sound path, with an empty string
        ' for the "" row.
        Dim run As JobRun = New JobRun("App.exe", "msgbox", "2", "Drink water", If(sound = "", "", soundFile)).Finish()
        Assert.Equal(0, run.ExitCode)
        Select Case sound
            ' &H55 is the only byte that WriteTone writes, so finding it in the ALSA file output
            ' shows that the given file was played.
            Case "given" : Assert.Contains(CByte(&H55), run.Played)
            Case "missing" : Assert.True(run.Played.Length > 0 AndAlso run.Played.All(Function(b) b = 0))
            ' Nothing means the ALSA file plugin never created played.raw, so no sound was opened.
            Case Else : Assert.Null(run.Played)
        End Select
    End Sub

    ''' <summary>The remindtext reminder plays the stored sound file unless TurnoffTipSound is set.</summary>
    <Theory>
    <InlineData(0, True)>
    <InlineData(1, False)>
    Sub RemindTextUsesTheStoredSettings(turnoffTipSound As Integer, played As Boolean)
        Const taskKey As String = "Software\LaunchTaskCommand\LaunchTaskCommand\My Task"
        Dim soundFile As String = Path.GetTempFileName() & ".wav"
        WriteTone(soundFile)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(taskKey)
            key.SetValue("ReminderText", "Stand up")
            key.SetValue("ReminderSoundFile", soundFile)
            ' The flag is stored as a DWORD, and a value of 1 turns the tip sound off.
            key.SetValue("TurnoffTipSound", turnoffTipSound, RegistryValueKind.DWord)
        End Using
        Try
            Dim run As JobRun = New JobRun("LaunchTaskCommand.exe", "remindtext", "2").Finish()
            Assert.Equal(0, run.ExitCode)
            ' The sound counts as played only when the tone's &H55 bytes reached the output file.
            Assert.Equal(played, run.Played IsNot Nothing AndAlso run.Played.Contains(CByte(&H55)))
        Finally
            ' The whole tree is deleted so that no stored task settings carry over into later
            ' runs.
            Registry.CurrentUser.DeleteSubKeyTree("Software\LaunchTaskCommand")
        End Try
    End Sub

    ''' <summary>The workstation is locked and the form ends the process after N seconds.</summary>
    <Fact>
    Sub LockSysDurationLocksThenEnds()
        ' With a 1-second duration the lock form closes on its first tick. Finish(10) leaves
        ' margin for Mono's start-up.
        Dim run As JobRun = New JobRun("LaunchTaskCommand.exe", "locksysduration", "1").Finish(10)
        Assert.Equal(0, run.ExitCode)
        ' Trim and Equal require LockWorkStation to be the only call recorded.
        Assert.Equal("LockWorkStation", run.Calls.Trim())
    End Sub

    ''' <summary>Other argument counts and unknown words do nothing.</summary>
    <Theory>
    <InlineData("App.exe", "nosuchword")>
    <InlineData("App.exe", "restart", "2", "3")>
    <InlineData("App.exe", "lock", "1", "2", "3")>
    <InlineData("LaunchTaskCommand.exe", "poweroff")>
    <InlineData("LaunchTaskCommand.exe", "restart", "2", "3")>
    Sub UnknownCommandDoesNothing(exe As String, ParamArray args() As String)
        ' The program must end within 10 s with exit code 0 and make no Windows call at all.
        Dim run As JobRun = New JobRun(exe, args).Finish(10)
        Assert.Equal(0, run.ExitCode)
        Assert.Equal("", run.Calls)
    End Sub

    ''' <summary>With no Start screen window found, both calls answer True.</summary>
    <Fact>
    Sub StartScreenSizeIsTrueWithNoWindow()
        Dim calls As String = Path.GetTempFileName()
        Environment.SetEnvironmentVariable("WINAPI_STANDIN_LOG", calls)
        Try
            Assert.True(LaunchTaskCommand.StartScreenWindowSize.SetStartScreenWindowSize(400, 300))
            Assert.True(LaunchTaskCommand.StartScreenWindowSize.RestoreStartScreenWindowSize())
        Finally
            ' The variable is cleared even on failure, so later in-process calls are not logged
            ' into this file.
            Environment.SetEnvironmentVariable("WINAPI_STANDIN_LOG", Nothing)
        End Try
        ' Exactly two lookups of that window class must be recorded across both calls.
        Assert.Equal(2, File.ReadAllLines(calls).Count(Function(line) line.StartsWith("FindWindow Windows.UI.Core.CoreWindow")))
    End Sub

    ''' <summary>Without WMI, System Restore answers False instead of failing.</summary>
    <Fact>
    Sub SystemRestoreWithoutWmiIsFalse()
        ' Mono has no WMI, so GetObject throws and the Catch turns that into False.
        Assert.False(SystemRestore.EnableSRForPartition(True, "C:\"))
        Assert.False(SystemRestore.CreateSystemPoint("before update"))
    End Sub

    ''' <summary>A half-second 8 kHz tone of 0x55 bytes.</summary>
    Private Shared Sub WriteTone(path As String)
        Using writer As New BinaryWriter(File.Create(path))
            ' The RIFF size is 36 header bytes after it (4 for "WAVE", 8 + 16 for fmt, 8 for the
            ' data header) plus 8000 data bytes.
            writer.Write(Text.Encoding.ASCII.GetBytes("RIFF")) : writer.Write(36 + 8000)
            writer.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt ")) : writer.Write(16)
            ' This is PCM, mono, 8000 Hz, 16000 bytes a second, 2-byte blocks and 16 bits, so 8000
            ' bytes give 4000 samples, or half a second.
            writer.Write(CShort(1)) : writer.Write(CShort(1)) : writer.Write(8000) : writer.Write(16000) : writer.Write(CShort(2)) : writer.Write(CShort(16))
            writer.Write(Text.Encoding.ASCII.GetBytes("data")) : writer.Write(8000)
            ' Each 16-bit sample is &H5555, so every byte of the data is &H55.
            writer.Write(Enumerable.Repeat(CByte(&H55), 8000).ToArray())
        End Using
    End Sub
End Class
