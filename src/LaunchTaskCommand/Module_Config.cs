/*
 * Wraps the system actions this launcher performs and the per-user settings it reads. All settings
 * live under one HKEY_CURRENT_USER key, whose path the static constructor builds once from the
 * application's company and product names, so every property reads or writes the same place. The
 * actions go straight to Win32 and MCI through P/Invoke, or to WMI through late binding. Most of
 * them ignore the native result, and the screensaver and restore-point paths also swallow
 * exceptions, so the restore point's boolean is the only failure signal callers get.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using LaunchTaskCommand.My;
using W7MPCL;

namespace LaunchTaskCommand
{
    internal static class Module_Config
    {
        /// <summary>
        /// Registry subkey shared by every settings property. It is assigned only in the static
        /// constructor, which runs before any member of the class is first used.
        /// </summary>
        static string STRegLocation;

        public static string ReminderText
        {
            get
            {
            return MyClsREG_SZ.GetRegValue(Microsoft.Win32.Registry.CurrentUser, STRegLocation, "ReminderText", "");
            }
        }

        public static bool TurnoffTipSound
        {
            get
            {
            return MyClsBlnREG_DWORD.RegIsSeted(Microsoft.Win32.Registry.CurrentUser, STRegLocation, "TurnoffTipSound");
            }
        }

        public static string PlaySoundFile
        {
            get
            {
            // The stored value is named "ReminderSoundFile", not after the property, so the getter
            // and setter must keep using the same value name or the setting is lost.
            return MyClsREG_SZ.GetRegValue(Microsoft.Win32.Registry.CurrentUser, STRegLocation, "ReminderSoundFile", "");
            }
            set
            {
            MyClsREG_SZ.SetRegValue(Microsoft.Win32.Registry.CurrentUser, STRegLocation, "ReminderSoundFile", value);
            }
        }

        [DllImport("User32", EntryPoint = "SendMessageA", SetLastError = true, CharSet = CharSet.Ansi, ExactSpelling = true, CallingConvention = CallingConvention.StdCall)]
        static extern int SendMessageA(IntPtr Hwnd, int Msg, IntPtr wParam, IntPtr lParam);

        static int WM_SYSCOMMAND = 274;
        /// <summary>
        /// With SC_MONITORPOWER, an lParam of 2 asks the display to power off.
        /// </summary>
        static IntPtr SC_MONITORPOWER = (IntPtr)61808;
        static IntPtr MONITOR_ON = (IntPtr)(-1);
        static IntPtr MONITOR_OFF = (IntPtr)(2);
        public static void TurnoffMonitor()
        {
             SendMessageA(MONITOR_ON, WM_SYSCOMMAND, SC_MONITORPOWER, MONITOR_OFF);
        }

        [DllImport("user32", EntryPoint = "GetDesktopWindow", SetLastError = true, CharSet = CharSet.Ansi, ExactSpelling = true, CallingConvention = CallingConvention.StdCall)]
        static extern int GetDesktopWindow();
        static int SC_SCREENSAVE = 0xf140;
        public static void StartScreenSaver()
        {
            try
            {
                int hWnd = GetDesktopWindow();
                // The screensaver request goes to the desktop window. Any exception, such as a
                // failure to bind the native entry point, is swallowed, so the caller carries on
                // without knowing.
                SendMessageA((IntPtr)hWnd, WM_SYSCOMMAND, (IntPtr)SC_SCREENSAVE, (IntPtr)0);
            }
            catch (Exception)
            {
            }

        }

        static int WM_APPCOMMAND = 0x319;
        /// <summary>
        /// WM_APPCOMMAND carries the command in the high word of lParam, so the mute command 8 is
        /// shifted up 16 bits: 8 * 0x10000 = 0x80000.
        /// </summary>
        static IntPtr APPCOMMAND_VOLUME_MUTE = (IntPtr)(8 * 0x10000);
        public static void MuteVolume()
        {
            // A hidden native window is created on each call only to supply a real handle, which
            // serves both as the message target and as the wParam source window.
            msgHandler msg = new msgHandler();
            SendMessageA(msg.Handle, WM_APPCOMMAND, msg.Handle, APPCOMMAND_VOLUME_MUTE);
        }

        [DllImport("winmm.dll", EntryPoint = "mciSendStringA", SetLastError = true, CharSet = CharSet.Ansi, ExactSpelling = true, CallingConvention = CallingConvention.StdCall)]
        static extern int mciSendString([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpstrCommand, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpstrReturnString, int uReturnLength, int hwndCallback);
        public static void OpenCDDoor()
        {
            // No return text is requested (length 0), so the empty buffer is never written.
            string returnString = "";
            string command = "Set CDAudio Door Open";
            mciSendString(ref command, ref returnString, 0, 0);
        }

        public static void CloseCDDoor()
        {
            string returnString = "";
            string command = "Set CDAudio Door Closed";
            mciSendString(ref command, ref returnString, 0, 0);
        }


        static Module_Config()
        {
            // Builds Software\<company>\<product>\My Task with both names trimmed and the product
            // name cut at its first '-'. For example, a product name "Tasks - Pro" splits to
            // "Tasks " and trims to "Tasks"; a name with no '-' is used whole.
            STRegLocation = "Software\\" + (Strings.Trim(MyProject.Application.Info.CompanyName) + "\\" + Strings.Trim(MyProject.Application.Info.ProductName.ToString().Split('-')[0]) + "\\My Task");
        }

        public static bool CreateSystemPoint(string RestorePointName)
        {
            string ret = "";
            object objWMI;
            try
            {
                // Binds to the WMI SystemRestore class through a moniker. If WMI can't be reached,
                // this throws and the catch returns false.
                objWMI = RuntimeHelpers.GetObjectValue(Interaction.GetObject("WinMgmts:/root/default:SystemRestore", null));
                // Only the first argument is flagged for copy-back, so LateGet may write a changed
                // name back into the argument array; the two numbers are passed one way.
                var copyBack = new[] { true, false, false };
                var CreateRestorePointRET = NewLateBinding.LateGet(objWMI, null,"CreateRestorePoint",
                    new object[] { RestorePointName, 12, 100 }, null, null, copyBack);
                ret = Conversions.ToString(CreateRestorePointRET);
                // Success means the return value converts to the string "0". Any other code, or an
                // exception anywhere above, ends at return false.
                if (Operators.CompareString(ret, "0", false) == 0)
                {
                    return true;
                }
            }
            catch (Exception)
            {
            }

            return false;
        }

        /// <summary>
        /// Exists only to own a window handle for MuteVolume.
        /// </summary>
        class msgHandler : NativeWindow
        {
            public msgHandler()
            {
                this.CreateHandle(new CreateParams { Caption = "" });
            }
        }
    }
}
