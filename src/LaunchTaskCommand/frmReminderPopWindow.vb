' A balloon pop-up shows reminder text in the bottom-right corner of the screen's working area and
' closes itself after the given countdown. While a sound path is given, it keeps playing a sound.
' The constructor stores its arguments before calling Init, which reads them to place the window,
' set the timeout and arm the sound timer. Closing the window ends the whole application.
Imports System.Windows.Forms
Imports DevComponents.DotNetBar

Namespace LaunchTaskCommand
Partial Public Class frmReminderPopWindow
    Inherits Balloon

    Private _CountDown As Integer = 0
    Private _TipText, _TipSoundFile As String

    Sub New(ByVal CountDown As Integer, ByVal TipText As String, ByVal TipSoundFile As String)
        InitializeComponent()
        _CountDown = CountDown
        _TipText = TipText
        _TipSoundFile = TipSoundFile
        Init()
    End Sub

    Private Sub Init()
        Dim workingRectangle As Rectangle = Screen.GetWorkingArea(Me)
        Me.Location = New Point(workingRectangle.Right - Me.Width, workingRectangle.Bottom - Me.Height)

        Me.CaptionText = My.Application.Info.Title.ToString.Split("-")(0) & "-通知"
        Me.ForeColor = Color.White

        AutoCloseTimeOut = _CountDown
        Me.Text = _TipText
        ' The timer starts only for a non-empty path. If the path is set but the file is missing,
        ' the tick falls back to the built-in clock resource.
        If _TipSoundFile <> "" Then
            TimerPlaySound.Enabled = True
        End If

    End Sub

    Private Sub frmReminderPopWindow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Application.Exit()    '//强制应用程序立即退出
        Application.DoEvents()
        End
    End Sub

    ''' <summary>
    ''' 提示音
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TimerPlaySound_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerPlaySound.Tick
        ' The timer is stopped while the blocking playback runs so ticks cannot pile up. It is
        ' then re-enabled, so the sound repeats until the window closes.
        TimerPlaySound.Enabled = False
        Dim toBePlayed As String = _TipSoundFile
        If toBePlayed <> "" AndAlso System.IO.File.Exists(toBePlayed) Then
            My.Computer.Audio.Play(toBePlayed, AudioPlayMode.WaitToComplete)
        Else
            My.Computer.Audio.Play(My.Resources.CLOCK_CH, AudioPlayMode.WaitToComplete)  '//上海话
        End If
        TimerPlaySound.Enabled = True
    End Sub

End Class
End Namespace
