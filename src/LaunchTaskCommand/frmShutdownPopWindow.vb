' A balloon pop-up counts down and then performs a power action such as shutdown, restart, log off
' or lock. The action is chosen by matching the given name case-insensitively against
' EnumActionType names. Init places the window, puts the name into the tip text and starts Timer1,
' and each tick lowers the number shown in lblRemainSec. Hiding the window through the close
' button or lblKnown leaves the timer running, so the action still happens. lblAbort instead exits
' the application and so cancels it.
Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Imports W7MPCL.PublicEnum


Namespace LaunchTaskCommand
Partial Public Class frmShutdownPopWindow
    Inherits Balloon

    Private _ShutdownType As String
    Private _remainSec As Integer

    Sub New(ByVal ShutdownType As String, ByVal remainSec As Short)
        MyBase.New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me._ShutdownType = ShutdownType
        Me._remainSec = remainSec
        Init()
    End Sub

    Private Sub frmShutdownPopWindow_CloseButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.CloseButtonClick
        Me.Hide()
    End Sub

    Private Sub Init()
        Dim workingRectangle As Rectangle = Screen.GetWorkingArea(Me)
        Me.Location = New Point(workingRectangle.Right - Me.Width, workingRectangle.Bottom - Me.Height)
        Me.CaptionText = Trim(My.Application.Info.Title.ToString.Split("-")(0)) & ":提醒"

        Me.AlertAnimation = DevComponents.DotNetBar.eAlertAnimation.BottomToTop
        Me.TopMost = True
        Me.ForeColor = Color.White

        '//切换好看的背景色
        Me.BackColor = Color.Silver
        Me.BackColor2 = Color.DimGray

        lblTip.Text = "系统将在  -  秒钟后自动" & Me._ShutdownType & "计算机!"
        ' The remaining seconds are held only in this label's text, which Timer1_Tick reads and
        ' rewrites on each tick, so the label is the countdown state.
        lblRemainSec.Text = _remainSec

        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' 关机倒计时
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabling the timer keeps the tick from re-entering while it runs. It is re-enabled at
        ' the end only while the count is still above zero. For example, a label of "3" becomes 2,
        ' then 1, then 0 on the third tick, which triggers the action.
        Timer1.Enabled = False
        lblRemainSec.Text = CInt(lblRemainSec.Text) - 1
        If CInt(lblRemainSec.Text) <= 0 Then
            ' A name that matches no case performs nothing, but the application still exits below.
            ' Several names share one option: Lock, LockSys and LockWorkStation all lock the
            ' system, and Shutdown and ExitWindows both shut down.
            Select Case Me._ShutdownType.ToLower
                Case EnumActionType.Shutdown.ToString.ToLower, EnumActionType.ExitWindows.ToString.ToLower
                    W7MPCL.Shutdown.ExitWindows(W7MPCL.Shutdown.RestartOptions.ShutDown, True)
                Case EnumActionType.Restart.ToString.ToLower
                    W7MPCL.Shutdown.ExitWindows(W7MPCL.Shutdown.RestartOptions.Restart, True)
                Case EnumActionType.LogOff.ToString.ToLower, EnumActionType.SignOut.ToString.ToLower
                    W7MPCL.Shutdown.ExitWindows(W7MPCL.Shutdown.RestartOptions.LogOff, True)
                Case EnumActionType.HybridShut.ToString.ToLower
                    W7MPCL.Shutdown.ExitWindows(W7MPCL.Shutdown.RestartOptions.HybridShut, True)
                Case EnumActionType.Suspend.ToString.ToLower
                    W7MPCL.Shutdown.ExitWindows(W7MPCL.Shutdown.RestartOptions.Suspend, True)
                Case EnumActionType.Hibernate.ToString.ToLower
                    W7MPCL.Shutdown.ExitWindows(W7MPCL.Shutdown.RestartOptions.Hibernate, True)
                Case EnumActionType.PowerOff.ToString.ToLower, EnumActionType.MorePoweroff.ToString.ToLower
                    W7MPCL.Shutdown.ExitWindows(W7MPCL.Shutdown.RestartOptions.PowerOff, True)
                Case EnumActionType.QuickShutdown.ToString.ToLower
                    W7MPCL.Shutdown.ExitWindows(W7MPCL.Shutdown.RestartOptions.ForcedShutdown, True)
                Case EnumActionType.QuickReboot.ToString.ToLower
                    W7MPCL.Shutdown.ExitWindows(W7MPCL.Shutdown.RestartOptions.ForcedReboot, True)
                Case EnumActionType.LockWorkStation.ToString.ToLower, EnumActionType.Lock.ToString.ToLower, EnumActionType.LockSys.ToString.ToLower
                    W7MPCL.Shutdown.LockSystem()
            End Select

            ' Once the action has been requested, the process is ended, and End stops execution
            ' without running further handlers.
            Application.Exit()    '//强制应用程序立即退出
            Application.DoEvents()
            End
        End If

        Timer1.Enabled = True
    End Sub

    Private Sub lblKnown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblKnown.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' 点击取消
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbort.Click
        ' Exiting before the count reaches zero is the only path in this form that stops the
        ' pending action.
        Application.Exit()    '//强制应用程序立即退出
        Application.DoEvents()
        End
    End Sub

End Class
End Namespace
