Imports Microsoft.Win32

Namespace W7MPCL
    ''' <summary>
    ''' ImageToIcon draws any Image into a new Bitmap first, because GetHicon is defined only on
    ''' Bitmap; the returned Icon wraps the icon handle made from that copy.
    ''' </summary>
    Public Class MyClsIcon
        Public Shared Function ImageToIcon(ByVal image As Image) As Icon
            Return Icon.FromHandle(New Bitmap(image).GetHicon())
        End Function
    End Class

    Public Class MyClsREG_SZ
        ''' <summary>
        ''' Gives defaultValue when the key or the value is absent.
        ''' </summary>
        Public Shared Function GetRegValue(ByVal root As RegistryKey, ByVal path As String, ByVal name As String, ByVal defaultValue As String) As String
            ' OpenSubKey opens the key read-only. A missing key gives Nothing, so the default is
            ' returned before any value is read.
            Using key As RegistryKey = root.OpenSubKey(path)
                If key Is Nothing Then Return defaultValue
                ' GetValue gives defaultValue when the key exists but has no value of that name.
                ' CStr turns a non-string value into text, so a DWORD of 5 comes back as "5".
                Return CStr(key.GetValue(name, defaultValue))
            End Using
        End Function

        Public Shared Sub SetRegValue(ByVal root As RegistryKey, ByVal path As String, ByVal name As String, ByVal value As String)
            ' CreateSubKey opens the key for writing when it exists and otherwise creates every
            ' missing level of the path, so the first save of a setting also works.
            Using key As RegistryKey = root.CreateSubKey(path)
                ' The value is always stored as REG_SZ, so numbers saved here are read back as
                ' text.
                key.SetValue(name, value, RegistryValueKind.String)
            End Using
        End Sub
    End Class

    Public Class MyClsBlnREG_DWORD
        Public Shared Function RegIsSeted(ByVal root As RegistryKey, ByVal path As String, ByVal name As String) As Boolean
            Using key As RegistryKey = root.OpenSubKey(path)
                ' Only a value that converts to exactly 1 counts as set. A missing key or value
                ' reads as 0 and gives False, and a REG_SZ "1" also gives True through CInt.
                Return key IsNot Nothing AndAlso CInt(key.GetValue(name, 0)) = 1
            End Using
        End Function
    End Class

    Public Class Native
        ''' <summary>
        ''' This is a count of seconds, and it must be set before LockSystemAndShowForm runs because
        ''' that method reads it once.
        ''' </summary>
        Public Shared LockSystemDuration As Integer

        ''' <summary>
        ''' Locks the workstation, then covers the screen with the seconds left until
        ''' LockSystemDuration has passed; the process ends when the form closes.
        ''' </summary>
        Public Shared Sub LockSystemAndShowForm()
            Shutdown.LockSystem()
            ' The countdown works on a local copy that the Tick lambda captures, so the shared
            ' field keeps its value.
            Dim remaining As Integer = LockSystemDuration
            Dim lockForm As New Form With {.FormBorderStyle = FormBorderStyle.None, .WindowState = FormWindowState.Maximized, .TopMost = True, .ShowInTaskbar = False, .BackColor = Color.Black}
            Dim remainingLabel As New Label With {.Dock = DockStyle.Fill, .ForeColor = Color.White, .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font(lockForm.Font.FontFamily, 48), .Text = CStr(remaining)}
            lockForm.Controls.Add(remainingLabel)
            ' A WinForms Timer ticks on the thread that runs the message loop started below, so
            ' the lambda can set the label text directly.
            Dim secondTimer As New Timer With {.Interval = 1000, .Enabled = True}
            AddHandler secondTimer.Tick, Sub()
                                             remaining -= 1
                                             remainingLabel.Text = CStr(remaining)
                                             ' Because the test is <= 0, a duration of 0 or less
                                             ' closes the form on the first tick, one second in. A
                                             ' duration of 3 shows 3, 2, 1 and 0, then closes
                                             ' after about 3 s.
                                             If remaining <= 0 Then lockForm.Close()
                                         End Sub
            ' Application.Run blocks until lockForm closes, so this method returns only when the
            ' countdown ends.
            Application.Run(lockForm)
        End Sub
    End Class
End Namespace
