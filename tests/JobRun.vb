''' <summary>
''' One start of App.exe or LaunchTaskCommand.exe from the build folder, as the task scheduler
''' starts it, with the Windows stand-in recording to this run's own file and the sound card
''' stand-in writing what it plays to another.
''' </summary>
Friend Class JobRun
    Public Shared ReadOnly BuildFolder As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly Program As Process
    Private ReadOnly ErrorText As Task(Of String)

    Sub New(exe As String, ParamArray args() As String)
        Directory.CreateDirectory(Folder)
        File.WriteAllText(InFolder("alsa.conf"), "pcm.default { type file slave.pcm { type null } file """ & InFolder("played.raw") & """ format ""raw"" }")
        Dim info As New ProcessStartInfo("mono", String.Join(" ", {Path.Combine(BuildFolder, exe)}.Concat(args).Select(Function(a) """" & a.Replace("""", "\""") & """"))) With {.UseShellExecute = False, .RedirectStandardError = True}
        info.EnvironmentVariables("WINAPI_STANDIN_LOG") = InFolder("calls.log")
        info.EnvironmentVariables("ALSA_CONFIG_PATH") = InFolder("alsa.conf")
        Program = Process.Start(info)
        ErrorText = Program.StandardError.ReadToEndAsync()
    End Sub

    Private Function InFolder(name As String) As String
        Return Path.Combine(Folder, name)
    End Function

    ''' <summary>Waits for the program to end by itself, and fails if it does not.</summary>
    Function Finish(Optional seconds As Integer = 30) As JobRun
        If Not Program.WaitForExit(seconds * 1000) Then
            Program.Kill()
            Throw New TimeoutException("the program did not end: " & Errors)
        End If
        Program.WaitForExit()
        Return Me
    End Function

    ReadOnly Property HasEnded As Boolean
        Get
            Return Program.HasExited
        End Get
    End Property

    Sub Kill()
        Program.Kill()
        Program.WaitForExit()
    End Sub

    ReadOnly Property ExitCode As Integer
        Get
            Return Program.ExitCode
        End Get
    End Property

    ReadOnly Property Errors As String
        Get
            Return If(ErrorText.Wait(2000), ErrorText.Result, "")
        End Get
    End Property

    ''' <summary>The Windows calls that the stand-in recorded, one a line.</summary>
    ReadOnly Property Calls As String
        Get
            Return If(File.Exists(InFolder("calls.log")), File.ReadAllText(InFolder("calls.log")), "")
        End Get
    End Property

    ''' <summary>What the sound card stand-in played; Nothing when nothing was played.</summary>
    ReadOnly Property Played As Byte()
        Get
            Return If(File.Exists(InFolder("played.raw")), File.ReadAllBytes(InFolder("played.raw")), Nothing)
        End Get
    End Property

    ''' <summary>Clicks the screen at a point of a window placed in the bottom-right corner.</summary>
    Shared Sub ClickBottomRight(formSize As Size, x As Integer, y As Integer)
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        Process.Start("xdotool", String.Format("mousemove {0} {1} click 1", area.Right - formSize.Width + x, area.Bottom - formSize.Height + y)).WaitForExit()
    End Sub
End Class
