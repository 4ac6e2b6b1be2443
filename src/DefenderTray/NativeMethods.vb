' Wraps Win32 and MCI calls for the tray program: window messages for monitor power, the screen
' saver and a volume-mute app command, MCI strings for the CD door, and a shell launcher. Each
' public routine stands alone, and the fields only hold fixed message and parameter values.
Namespace DefenderTray
Module NativeMethods

    Private Class HiddenWindow
        Inherits System.Windows.Forms.NativeWindow
        ''' <summary>
        ''' Creating the handle gives SendAppCommand a real window to send its message to.
        ''' </summary>
        Public Sub New()
            Call CreateHandle(New System.Windows.Forms.CreateParams With {.Caption = ""})
        End Sub
    End Class

    Private WM_SYSCOMMAND As Integer = &H112&
    Private SC_MONITORPOWER As IntPtr = &HF170&
    Private TargetWindowHandle As IntPtr = -1
    ''' <summary>
    ''' For SC_MONITORPOWER, an lParam of 2 asks the display to power off.
    ''' </summary>
    Private MONITOR_OFF As IntPtr = 2

    Private SC_SCREENSAVE As Integer = &HF140&
    Private WM_APPCOMMAND As Integer = &H319&
    Private VolumeMuteCommand As IntPtr = &H80000
    Private Declare Function GetDesktopWindow Lib "user32" () As Integer
    Private Declare Function SendMessageA Lib "User32" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    Private Declare Function mciSendStringA Lib "winmm.dll" (ByVal commandString As String, ByVal returnString As String, ByVal returnLength As Integer, ByVal callback As Integer) As Integer

    Public Sub TurnOffMonitor()

        SendMessageA(TargetWindowHandle, WM_SYSCOMMAND, SC_MONITORPOWER, MONITOR_OFF)
    End Sub

    Public Sub StartScreenSaver()
        Try
            Dim desktopHandle As Integer = GetDesktopWindow()
            SendMessageA(desktopHandle, WM_SYSCOMMAND, SC_SCREENSAVE, 0)
        Catch
        End Try
    End Sub

    Public Sub SendAppCommand()
        Dim native_window As New HiddenWindow
        ' WM_APPCOMMAND carries the command in the high word of lParam. This hidden window does
        ' not handle the message, so it goes to default processing.
        SendMessageA(native_window.Handle, WM_APPCOMMAND, native_window.Handle, VolumeMuteCommand)
    End Sub

    Public Sub OpenCdDoor()
        Dim command As String = "Set CDAudio Door Open"
        ' An empty reply buffer is passed and the MCI result code is ignored, so a missing drive
        ' fails silently.
        Call mciSendStringA(command, "", 0, 0)
    End Sub

    Public Sub CloseCdDoor()
        Dim command As String = "Set CDAudio Door Closed"
        Call mciSendStringA(command, "", 0, 0)
    End Sub


    Public Sub RunShellCommand(SystemCommand As String)
        Try
            ' Failures such as a missing program are caught and shown in a message box, so they do
            ' not escape to the caller.
            Shell(SystemCommand, vbMinimizedFocus)
        Catch EX As Exception
            MessageBox.Show(EX.Message)
        End Try
    End Sub

End Module
End Namespace
