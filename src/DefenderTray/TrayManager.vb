' Shows a notification-area icon whose context menu opens the Windows Defender console or quits.
' InitializeTray must run first: it names and fills the menu, attaches it to the icon and makes
' the icon visible. The open item and a double-click on the icon both go through OpenWinDef, while
' the exit item hides the icon and ends the process.
Imports W7MPCL

Namespace DefenderTray
Module TrayManager

    Friend WithEvents TrayMenu As New ContextMenuStrip
    Friend WithEvents Notifier As New NotifyIcon
    Friend WithEvents OpenDefenderItem As New ToolStripMenuItem
    Friend WithEvents ExitItem As New ToolStripMenuItem
    Friend WithEvents MenuSeparator As New ToolStripSeparator

    Sub InitializeTray()
        OpenDefenderItem.Name = "tsmiOpenWinDefender"
        OpenDefenderItem.Text = "Open Windows Defender"

        ExitItem.Name = "tsmiExit"
        ExitItem.Text = "Exit"

        TrayMenu.Name = "cmWinDefender"
        ' The separator sits between the open and exit items.
        TrayMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {OpenDefenderItem, MenuSeparator, ExitItem})


        Notifier.ContextMenuStrip = TrayMenu
        Notifier.Text = "Windows Defender Status Manager - " + My.Application.Info.CompanyName
        Notifier.Icon = MyClsIcon.ImageToIcon(My.Resources.WinDefender32)
        ' This handler has no Handles clause, so this line is its only hookup; calling
        ' InitializeTray twice would open the console twice per double-click.
        AddHandler Notifier.DoubleClick, AddressOf Notifier_DoubleClick
        Notifier.Visible = True
    End Sub

    Private Sub OpenWinDef()
        Try
            ' Uses a fixed install path; a missing file or failed start is only reported in a
            ' message box.
            Process.Start("C:\Program Files\Windows Defender\MSASCui.exe")

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub OpenDefenderItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenDefenderItem.Click
        OpenWinDef()
    End Sub

    Private Sub ExitItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExitItem.Click
        ' The icon is hidden before End so it does not linger in the notification area.
        Notifier.Visible = False

        Application.Exit()
        Application.DoEvents()
        End
    End Sub

    Private Sub Notifier_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        OpenWinDef()
    End Sub
End Module
End Namespace
