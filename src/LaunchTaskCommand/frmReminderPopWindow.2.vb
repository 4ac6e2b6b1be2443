Imports DevComponents.DotNetBar
Imports System.IO

' ReSharper disable CheckNamespace
Namespace LaunchTaskCommand
' ReSharper restore CheckNamespace
Public Class frmReminderPopWindow

    Dim intReminderCountDownTime As Integer = 0
    Dim _strReminderTipText As String
    Dim _strReminderTipSoundFile As String


    Sub New(CountDown As Integer, TipText As String, TipSoundFile As String)
        InitializeComponent()
        intReminderCountDownTime = CountDown
        _strReminderTipText = TipText
        _strReminderTipSoundFile = TipSoundFile
        SetReminderDetail()

    End Sub

    Private Sub SetReminderDetail()
        Dim workingArea As Rectangle = Screen.GetWorkingArea(Me)
        ' Places the balloon in the bottom-right corner of the working area, which excludes the
        ' taskbar.
        Me.Location = New Point((workingArea.Right - Me.Width), (workingArea.Bottom - Me.Height))
        ' Keeps only the title text before the first hyphen; "App - Pro" becomes "App  -
        ' Reminder".
        Me.CaptionText = (My.Application.Info.Title.ToString.Split("-"c))(0) & " - Reminder"
        Me.ForeColor = Color.White
        AutoCloseTimeOut = intReminderCountDownTime
        Me.Text = _strReminderTipText
        If _strReminderTipSoundFile <> "" Then
            TimerPlaySound.Enabled = True
        End If

    End Sub


    ''' <summary>
    ''' Main runs a message loop with no main form, so closing this balloon is what ends the
    ''' process.
    ''' </summary>
    Private Sub frmReminderPopWindow_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Application.Exit()
        Application.DoEvents()
        End
    End Sub

    Private Sub TimerPlaySound_Tick(sender As Object, e As EventArgs) Handles TimerPlaySound.Tick
        ' Play blocks until the sound ends, so the timer is paused while it plays and restarted
        ' afterwards, repeating the sound about one second after each play.
        TimerPlaySound.Enabled = False
        Dim AlarmSound As String = _strReminderTipSoundFile
        If AlarmSound <> "" AndAlso File.Exists(AlarmSound) Then
            My.Computer.Audio.Play(AlarmSound, AudioPlayMode.WaitToComplete)
        Else
            ' A sound path that is set but missing on disk falls back to the built-in clock sound.
            My.Computer.Audio.Play(DefenderTray.DefenderIcons.CLOCK_CH, AudioPlayMode.WaitToComplete)
        End If

        TimerPlaySound.Enabled = True
    End Sub

End Class
End Namespace
