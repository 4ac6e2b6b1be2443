' Shows a balloon in the bottom-right corner of the working area that counts down seconds, then
' runs a shutdown-style action. The action name and starting count sit in the two fields, which
' must be set before Initialise copies them into the labels and starts the timer. Each tick lowers
' the count and, at zero, runs the matching action and ends the program.
Imports DevComponents.DotNetBar
Imports W7MPCL

Namespace LaunchTaskCommand
Partial Public Class frmShutdownPopWindow
    Inherits Balloon
    Dim strShutdownType As String
    Dim iSec As Integer
    Private Sub Initialise()
        '将窗体显示在右下角
        Dim screenRectangle As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(Me)
        Me.Location = New System.Drawing.Point(screenRectangle.Right - Me.Width, screenRectangle.Bottom - Me.Height)
        ' Keeps only the title text before the first hyphen, so "Tool - Beta" becomes "Tool -
        ' Shutdown".
        Me.CaptionText = Trim(My.Application.Info.Title.ToString.Split("-"c)(0)) + " - Shutdown"
        Me.AlertAnimation = eAlertAnimation.BottomToTop
        Me.TopMost = True
        Me.ForeColor = Color.White
        Me.BackColor = Color.Silver
        Me.BackColor2 = Color.DimGray
        Me.lblTip.Text = "System Will " & strShutdownType & ", please save your works..."
        Me.lblRemainSec.Text = CStr(iSec)
        RefreshTimer.Enabled = True
    End Sub
    Private Sub RefreshTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        ' The timer is paused while a tick is handled and re-enabled at the end, so ticks do not
        ' overlap.
        RefreshTimer.Enabled = False
        ' The label text itself holds the countdown, so "10" becomes "9".
        lblRemainSec.Text = CStr(CInt(lblRemainSec.Text) - 1)
        If CInt(lblRemainSec.Text) = 0 Then
            ' Lower-casing both sides makes the match against the enum member names
            ' case-insensitive.
            Dim ActionType As String = strShutdownType.ToLower
            If ActionType = PublicEnum.EnumActionType.SwitchUser.ToString.ToLower Then
                Shutdown.ExitWindows(Shutdown.RestartOptions.SwitchUsers, True)
            ElseIf ActionType = PublicEnum.EnumActionType.Logoff.ToString.ToLower Then
                Shutdown.ExitWindows(Shutdown.RestartOptions.Logoff, True)
            ElseIf ActionType = PublicEnum.EnumActionType.Sleep.ToString.ToLower Then
                Shutdown.ExitWindows(Shutdown.RestartOptions.Sleep, True)
            ElseIf ActionType = PublicEnum.EnumActionType.Shutdown.ToString.ToLower Then
                Shutdown.ExitWindows(Shutdown.RestartOptions.ShutDown, True)
            ElseIf ActionType = PublicEnum.EnumActionType.Restart.ToString.ToLower Then
                Shutdown.ExitWindows(Shutdown.RestartOptions.Reboot, True)
            ElseIf ActionType = PublicEnum.EnumActionType.HybirdShutdown.ToString.ToLower Then
                Shutdown.ExitWindows(Shutdown.RestartOptions.HybridShutdown, True)
            ElseIf ActionType = PublicEnum.EnumActionType.LockWindow.ToString.ToLower Then
                Shutdown.LockSystem()
            End If
            ' A name that matches no branch still closes the program without any action.
            Application.Exit()
            Application.DoEvents()
            End
        End If
        RefreshTimer.Enabled = True
    End Sub


End Class
End Namespace
