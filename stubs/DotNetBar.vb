' Stand-in for the Balloon alert window of the commercial DevComponents.DotNetBar control library,
' which no package registry serves: only the members that the popup windows use. A borderless
' form that paints its background from BackColor to BackColor2, its border, caption image and
' caption text, and its Text in the body; the close button at the top right raises
' CloseButtonClick, or closes the balloon when nothing handles it; AutoCloseTimeOut above 0
' closes it after that many seconds.
Namespace DevComponents.DotNetBar

    Public Enum eBallonStyle
        Office2007Alert
    End Enum

    Public Enum eAlertAnimation
        BottomToTop
    End Enum

    Public Class Balloon
        Inherits Form

        Private Const CaptionHeight As Integer = 28
        Private ReadOnly CloseTimer As New Timer
        Private _CaptionText As String = ""

        Public Event CloseButtonClick As EventHandler

        Public Property BackColor2 As Color = Color.White
        Public Property BorderColor As Color = Color.Gray
        Public Property CaptionColor As Color = SystemColors.ControlText
        Public Property CaptionFont As Font = SystemFonts.CaptionFont
        Public Property CaptionImage As Image
        Public Property Style As eBallonStyle
        ''' <summary>
        ''' This stub stores AlertAnimation but never reads it, so the balloon simply appears,
        ''' whereas DotNetBar uses the setting to animate how an alert balloon is shown.
        ''' </summary>
        Public Property AlertAnimation As eAlertAnimation
        Public Property AutoCloseTimeOut As Integer

        Public Property CaptionText As String
            Get
                Return _CaptionText
            End Get
            Set(value As String)
                _CaptionText = value
                Invalidate()
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                Invalidate()
            End Set
        End Property

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            StartPosition = FormStartPosition.Manual
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            AddHandler CloseTimer.Tick, Sub() Close()
        End Sub

        Private ReadOnly Property CloseButtonBounds As Rectangle
            Get
                Return New Rectangle(ClientSize.Width - CaptionHeight, 0, CaptionHeight, CaptionHeight)
            End Get
        End Property

        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            If AutoCloseTimeOut > 0 Then
                CloseTimer.Interval = AutoCloseTimeOut * 1000
                CloseTimer.Start()
            End If
        End Sub

        Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
            Using brush As New Drawing2D.LinearGradientBrush(ClientRectangle, BackColor, BackColor2, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brush, ClientRectangle)
            End Using
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim captionLeft As Integer = 6
            If CaptionImage IsNot Nothing Then
                e.Graphics.DrawImage(CaptionImage, 6, (CaptionHeight - 16) \ 2, 16, 16)
                captionLeft += 20
            End If
            Dim captionBounds As New Rectangle(captionLeft, 0, CloseButtonBounds.Left - captionLeft, CaptionHeight)
            TextRenderer.DrawText(e.Graphics, CaptionText, CaptionFont, captionBounds, CaptionColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            TextRenderer.DrawText(e.Graphics, "x", CaptionFont, CloseButtonBounds, CaptionColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Dim body As New Rectangle(8, CaptionHeight, ClientSize.Width - 16, ClientSize.Height - CaptionHeight - 8)
            TextRenderer.DrawText(e.Graphics, Text, Font, body, ForeColor, TextFormatFlags.WordBreak Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Using pen As New Pen(BorderColor)
                e.Graphics.DrawRectangle(pen, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
            End Using
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If Not CloseButtonBounds.Contains(e.Location) Then Return
            If CloseButtonClickEvent Is Nothing Then
                Close()
            Else
                RaiseEvent CloseButtonClick(Me, EventArgs.Empty)
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then CloseTimer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
