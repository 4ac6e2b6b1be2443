Namespace LaunchTaskCommand
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShutdownPopWindow
    Inherits DevComponents.DotNetBar.Balloon

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblTip As System.Windows.Forms.Label
    Friend WithEvents lblRemainSec As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblKnown As System.Windows.Forms.Label
    Friend WithEvents lblAbort As System.Windows.Forms.Label
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmShutdownPopWindow))
        Me.lblTip = New System.Windows.Forms.Label
        Me.lblRemainSec = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblKnown = New System.Windows.Forms.Label
        Me.lblAbort = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblTip
        '
        Me.lblTip.BackColor = System.Drawing.Color.Transparent
        Me.lblTip.ForeColor = System.Drawing.Color.White
        Me.lblTip.Location = New System.Drawing.Point(13, 50)
        Me.lblTip.Name = "lblTip"
        Me.lblTip.Size = New System.Drawing.Size(233, 42)
        Me.lblTip.TabIndex = 11
        Me.lblTip.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRemainSec
        '
        Me.lblRemainSec.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRemainSec.BackColor = System.Drawing.Color.Transparent
        Me.lblRemainSec.Font = New System.Drawing.Font("微软雅黑", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblRemainSec.ForeColor = System.Drawing.Color.White
        Me.lblRemainSec.Location = New System.Drawing.Point(13, 100)
        Me.lblRemainSec.Name = "lblRemainSec"
        Me.lblRemainSec.Size = New System.Drawing.Size(233, 28)
        Me.lblRemainSec.TabIndex = 12
        Me.lblRemainSec.Text = "0"
        Me.lblRemainSec.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'lblKnown
        '
        Me.lblKnown.AutoSize = True
        Me.lblKnown.BackColor = System.Drawing.Color.Transparent
        Me.lblKnown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblKnown.Font = New System.Drawing.Font("微软雅黑", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblKnown.ForeColor = System.Drawing.Color.White
        Me.lblKnown.Location = New System.Drawing.Point(182, 147)
        Me.lblKnown.Name = "lblKnown"
        Me.lblKnown.Size = New System.Drawing.Size(67, 20)
        Me.lblKnown.TabIndex = 19
        Me.lblKnown.Text = "我知道了"
        '
        'lblAbort
        '
        Me.lblAbort.AutoSize = True
        Me.lblAbort.BackColor = System.Drawing.Color.Transparent
        Me.lblAbort.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAbort.Font = New System.Drawing.Font("微软雅黑", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblAbort.ForeColor = System.Drawing.Color.White
        Me.lblAbort.Location = New System.Drawing.Point(123, 147)
        Me.lblAbort.Name = "lblAbort"
        Me.lblAbort.Size = New System.Drawing.Size(50, 20)
        Me.lblAbort.TabIndex = 20
        Me.lblAbort.Text = "取消"
        '
        'frmShutdownPopWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BorderColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.CaptionColor = System.Drawing.Color.White
        Me.CaptionFont = New System.Drawing.Font("微软雅黑", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionImage = CType(resources.GetObject("$this.CaptionImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(258, 175)
        Me.Controls.Add(Me.lblAbort)
        Me.Controls.Add(Me.lblKnown)
        Me.Controls.Add(Me.lblRemainSec)
        Me.Controls.Add(Me.lblTip)
        Me.Font = New System.Drawing.Font("微软雅黑", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmShutdownPopWindow"
        Me.Style = DevComponents.DotNetBar.eBallonStyle.Office2007Alert
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
