' Finds the top-level window whose class is "Windows.UI.Core.CoreWindow" and moves it to the
' bottom-left of the primary screen at a chosen size, or back to full screen.
Namespace LaunchTaskCommand
Public Class StartScreenWindowSize
    Private Declare Auto Function FindWindow Lib "user32.dll" (ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpWindowName As String) As IntPtr
    Private Declare Function MoveWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Boolean) As Boolean
    Public Shared Function SetStartScreenWindowSize(ByVal NewWidth As Integer, ByVal NewHeight As Integer) As Boolean
        Try
            Dim screenBounds As Rectangle = Screen.PrimaryScreen.Bounds
            ' Passing Nothing as the title matches any title, so the first top-level window with
            ' this class is used.
            Dim sc As IntPtr = FindWindow("Windows.UI.Core.CoreWindow", Nothing)
            If Not (sc = IntPtr.Zero) Then
                ' With a 1080-pixel screen and NewHeight 600, y = 1080 - 560 = 520, so the
                ' window's bottom edge sits 40 pixels below the screen.
                MoveWindow(sc, 0, screenBounds.Height - (NewHeight - 40), NewWidth, NewHeight, True)
            End If

            ' Also returns True when no window was found; only an exception gives False.
            Return True
        Catch ex As Exception
        End Try

        Return False
    End Function

    Public Shared Function RestoreStartScreenWindowSize() As Boolean
        Try
            Dim screenBounds As Rectangle = Screen.PrimaryScreen.Bounds
            Dim sc As IntPtr = FindWindow("Windows.UI.Core.CoreWindow", Nothing)
            If Not (sc = IntPtr.Zero) Then
                ' Undoes the resize by giving the window the primary screen's full bounds at the
                ' origin.
                MoveWindow(sc, 0, 0, screenBounds.Width, screenBounds.Height, True)
            End If

            Return True
        Catch ex As Exception
        End Try

        Return False
    End Function
End Class
End Namespace
