Namespace W7MPCL
    Public Class PublicEnum
        ''' <summary>
        ''' The action words of both programs' command lines and of the countdown popup; they are
        ''' matched against the member names without regard to case.
        ''' </summary>
        Public Enum EnumActionType
            SignOut
            Shutdown
            Restart
            MorePoweroff
            QuickShutdown
            QuickReboot
            LockSys
            CloseMonitor
            OpenCDDoor
            CloseCDDoor
            RunSreenSaver
            MuteVolume
            RemindFile
            RemindUrl
            RemindText
            MakeSystemPoint
            LockSysDuration
            PowerOff
            ExitWindows
            Logoff
            Hibernate
            Suspend
            Lock
            ScreenSaver
            CD_DoorOpen
            CD_DoorClose
            FreshDesktop
            MonitorPower
            ShowDesktop
            ProgramOpen
            ProgramOpenOther
            UseKeyboard
            CreateSystemRestore
            SetShutdownComputerDelayTimer
            Msgbox
            HybridShut
            LockWorkStation
            SwitchUser
            Sleep
            HybirdShutdown
            LockWindow
        End Enum
    End Class
End Namespace
