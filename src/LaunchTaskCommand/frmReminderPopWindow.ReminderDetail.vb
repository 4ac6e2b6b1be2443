' Places the reminder popup in the bottom-right corner and fills it from its three fields. The
' sound timer starts only when a sound file is set.
Imports DevComponents.DotNetBar
Imports System.IO

' ReSharper disable CheckNamespace
Namespace LaunchTaskCommand
' ReSharper restore CheckNamespace
Partial Public Class frmReminderPopWindow

    Dim intReminderCountDownTime As Integer = 0
    Dim _strReminderTipText As String
    Dim _strReminderTipSoundFile As String


    Private Sub SetReminderDetail()
        Dim workingArea As Rectangle = Screen.GetWorkingArea(Me)
        ' For example, a 1920x1040 working area and a 300x150 form give the location (1620, 890).
        Me.Location = New Point((workingArea.Right - Me.Width), (workingArea.Bottom - Me.Height))
        Me.CaptionText = (My.Application.Info.Title.ToString.Split("-"c))(0) & " - Reminder"
        Me.ForeColor = Color.White
        AutoCloseTimeOut = intReminderCountDownTime
        Me.Text = _strReminderTipText
        ' In VB, Nothing compares equal to "", so an unset sound file also leaves the timer off.
        If _strReminderTipSoundFile <> "" Then
            TimerPlaySound.Enabled = True
        End If

    End Sub


End Class
End Namespace
