/*
 * Command-line entry point that maps its first argument to one system action. The argument is
 * compared without regard to case against the lowercased names of EnumActionType members. With one
 * argument, the action runs at once and the process ends when Main returns. With two, power
 * actions open a shutdown pop-up, reminders open a file or URL or show a text pop-up, and the rest
 * create a restore point or lock for a duration, using the second argument as the parameter. Any
 * other argument count, or a name that matches nothing, does nothing.
 */
using System;
using System.Diagnostics;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;
using W7MPCL;
using EnumActionType = W7MPCL.PublicEnum.EnumActionType;

namespace LaunchTaskCommand
{
    internal static class Module_Main
    {
        [STAThread]
        public static void Main(string[] comArg)
        {
            Application.EnableVisualStyles();

            // Single-argument form: each branch acts at once with no prompt. A name not listed
            // here, such as RemindText, falls through, and the program exits with no effect.
            if (comArg.Length == 1)
            {
                // Lowercasing both sides makes the match case-insensitive; for example, "SHUTDOWN"
                // and "Shutdown" both reach the Shutdown branch.
                var comLowerString = comArg[0].ToLower();
                if (Operators.CompareString(comLowerString, (EnumActionType.SignOut).ToString().ToLower(), false) == 0) //Sign_Out
                {
                    Shutdown.ExitWindows(Shutdown.RestartOptions.Logoff, true);
                }

                else if (Operators.CompareString(comLowerString, (EnumActionType.Shutdown).ToString().ToLower(), false) == 0) //Shutdown
                {
                    Shutdown.ExitWindows(Shutdown.RestartOptions.Shutdown, true);
                }

                else if (Operators.CompareString(comLowerString, (EnumActionType.Restart).ToString().ToLower(), false) == 0) //restart
                {
                    Shutdown.ExitWindows(Shutdown.RestartOptions.Reboot, true);
                }

                else if (Operators.CompareString(comLowerString, (EnumActionType.MorePoweroff).ToString().ToLower(), false) == 0) //MorePowerOff
                {
                    Shutdown.ExitWindows(Shutdown.RestartOptions.PowerOff, true);
                }

                else if (Operators.CompareString(comLowerString, (EnumActionType.QuickShutdown).ToString().ToLower(), false) == 0) //QuickFormatShutDown
                {
                    Shutdown.ExitWindows(Shutdown.RestartOptions.ForcedShutdown, true);
                }
                else if (Operators.CompareString(comLowerString, (EnumActionType.QuickReboot).ToString().ToLower(), false) == 0) //QuickFormatRestart
                {
                    Shutdown.ExitWindows(Shutdown.RestartOptions.ForcedReboot, true);
                }
                else if (Operators.CompareString(comLowerString, (EnumActionType.LockSys).ToString().ToLower(), false) == 0) //LockSys
                {
                    Shutdown.LockSystem();
                }
                else if (Operators.CompareString(comLowerString, (EnumActionType.CloseMonitor).ToString().ToLower(), false) == 0)
                {
                    // These remaining actions call Module_Config helpers that return nothing, so a
                    // failed action gives no feedback.
                    Module_Config.TurnoffMonitor();
                }
                else if (Operators.CompareString(comLowerString, (EnumActionType.OpenCDDoor).ToString().ToLower(), false) == 0)
                {
                    Module_Config.OpenCDDoor();
                }
                else if (Operators.CompareString(comLowerString, (EnumActionType.CloseCDDoor).ToString().ToLower(), false) == 0)
                {
                    Module_Config.CloseCDDoor();
                }
                else if (Operators.CompareString(comLowerString, (EnumActionType.RunSreenSaver).ToString().ToLower(), false) == 0)
                {
                    Module_Config.StartScreenSaver();
                }
                else if (Operators.CompareString(comLowerString, (EnumActionType.MuteVolume).ToString().ToLower(), false) == 0)
                {
                    Module_Config.MuteVolume();
                }

            }
            else if (comArg.Length == 2)
            {
                var comLowerString = comArg[0].ToLower();
                // These seven power and lock actions get a pop-up instead of acting at once. The
                // second argument is parsed as a short and passed to the form; a non-numeric or
                // out-of-range value throws here and is not caught.
                if (Operators.CompareString(comLowerString, (EnumActionType.QuickShutdown).ToString().ToLower(), false) == 0 ||
                    Operators.CompareString(comLowerString, (EnumActionType.QuickReboot).ToString().ToLower(), false) == 0 ||
                    Operators.CompareString(comLowerString, (EnumActionType.Shutdown).ToString().ToLower(), false)  == 0 ||
                    Operators.CompareString(comLowerString, (EnumActionType.Restart).ToString().ToLower(), false) == 0 ||
                    Operators.CompareString(comLowerString, (EnumActionType.LockSys).ToString().ToLower(), false) == 0 ||
                    Operators.CompareString(comLowerString, (EnumActionType.MorePoweroff).ToString().ToLower(), false) == 0 ||
                    Operators.CompareString(comLowerString, (EnumActionType.SignOut).ToString().ToLower(), false) == 0)
                {
                    var fShutdownPop = new frmShutdownPopWindow(comArg[0], Conversions.ToShort(comArg[1]));
                    fShutdownPop.Show();
                    // Running with no form keeps a message loop alive for the shown pop-up.
                    // Without it, Main would return and the process would end as soon as the form
                    // appeared.
                    Application.Run();
                }
                else if (Operators.CompareString(comLowerString, (EnumActionType.RemindFile).ToString().ToLower(), false) == 0 ||
                    Operators.CompareString(comLowerString, (EnumActionType.RemindUrl).ToString().ToLower(), false) == 0)
                {
                    try
                    {
                        // The second argument is a path or URL handed to Process.Start. A failure
                        // is reported in a message box instead of ending the program with an
                        // exception.
                        Process.Start(comArg[1]);
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show(ex.Message);
                    }

                }
                else if (Operators.CompareString(comLowerString, (EnumActionType.RemindText).ToString().ToLower(), false) == 0)
                {
                    // The reminder text comes from the registry, not the command line; the second
                    // argument is an integer passed to the form. When TurnoffTipSound is set, an
                    // empty sound path is passed instead of the stored file.
                    var fReminderPop = new frmReminderPopWindow(
                        Conversions.ToInteger(comArg[1]), Module_Config.ReminderText, Module_Config.TurnoffTipSound ? "" : Module_Config.PlaySoundFile);
                    fReminderPop.Show();
                    Application.Run();
                }
                else if (Operators.CompareString(comLowerString, (EnumActionType.MakeSystemPoint).ToString().ToLower(), false) == 0)
                {
                    // Without administrator rights, both arguments go to RelaunchElevated and no
                    // restore point is attempted here. The boolean from CreateSystemPoint is
                    // ignored, so a failure is silent.
                    if (DefenderTray.ElevationHelper.IsRunningAsAdministrator())
                    {
                        Module_Config.CreateSystemPoint(comArg[1]);
                    }
                    else
                    {
                        DefenderTray.ElevationHelper.RelaunchElevated(comArg[0], comArg[1]);
                    }

                }
                else if (Operators.CompareString(comLowerString, (EnumActionType.LockSysDuration).ToString().ToLower(), false) == 0)
                {
                    // The duration is stored on Native before the call, since
                    // LockSystemAndShowForm takes no parameters. A non-numeric second argument
                    // throws at this conversion.
                    Native.LockSystemDuration = Conversions.ToInteger(comArg[1]);
                    Native.LockSystemAndShowForm();
                }
            }
        }
    }
}
