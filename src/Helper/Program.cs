using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Helper
{
    internal static class Program
    {
        private static string programPath;

        private static string updatePackagePath;

        private static string programName;

        [DllImport("QTConfig.dll", EntryPoint = "QT_EnableConfig", CallingConvention = CallingConvention.Cdecl)]
        public static extern bool EnableConfig(string p0);

        [MethodImpl(MethodImplOptions.NoInlining)]
        static Program()
        {
            StringTable.Initialize();
            RuntimeGuard.Initialize();
            Program.programPath = Path.Combine(quameVik.CoreFoundation.Folder.AppFolder, StringTable.Get(606));
            Program.updatePackagePath = Path.Combine(quameVik.CoreFoundation.Folder.AppFolder, StringTable.Get(648));
            Program.programName = StringTable.Get(666);
        }

        [MethodImpl(MethodImplOptions.NoInlining), STAThread]
        public static void Main()
        {
            try
            {
                quameVik.Android.AirSetting.LoadDomainName(false);
                if (quameVik.CoreFoundation.Folder.AppType != quameVik.CoreFoundation.RunType.Helper)
                {
                    Program.PrepareEnvironment();
                }
                if (My.MyProject.Application.CommandLineArgs.Count == 0)
                {
                    Program.RunDefault("");
                }
                else
                {
                    List<string> arguments = new List<string>();
                    foreach (string current in My.MyProject.Application.CommandLineArgs)
                    {
                        arguments.Add(current);
                    }
                    string[] array = arguments.ToArray();
                    string command = array[0];
                    quameVik.CoreFoundation.Common.LogException(string.Format(StringTable.Get(686), string.Join(StringTable.Get(736), array)));
                    if (command == StringTable.Get(774))
                    {
                        Program.SetStartWithWindows(true);
                    }
                    else if (command == StringTable.Get(788))
                    {
                        Program.ResetSettings();
                    }
                    else if (command == StringTable.Get(796))
                    {
                        Program.DeleteShortcut();
                        Program.SetStartWithWindows(false);
                    }
                    else if (command == StringTable.Get(804))
                    {
                        Program.RunUpdate();
                    }
                    else if (command == StringTable.Get(812))
                    {
                        Program.RunRepair();
                    }
                    else if (command == StringTable.Get(820))
                    {
                        Program.RunCleanup();
                    }
                    else if (command == StringTable.Get(850))
                    {
                        Program.ShowUpdateWindow(My.MyProject.Application.CommandLineArgs, false);
                    }
                    else if (command == StringTable.Get(868))
                    {
                        Program.ShowUpdateWindow(My.MyProject.Application.CommandLineArgs, true);
                    }
                    else if (command == StringTable.Get(898))
                    {
                        Program.CreateShortcut();
                    }
                    else if (command == StringTable.Get(928))
                    {
                        Helper.DesktopLink.ModifyShortcut(My.MyProject.Application.CommandLineArgs[1], -1);
                    }
                    else if (command == StringTable.Get(950))
                    {
                        Program.HandleArguments(array);
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void ShowUpdateWindow(ReadOnlyCollection<string> arguments, bool canForceUpgrade = false)
        {
            Helper.AirDroidHelperInterface.OnForceUpgrade += (sender, args) => Program.RunUpdate();
            Helper.AirDroidHelperInterface.CheckUpdate(new List<string>(arguments), true, canForceUpgrade, null);
            if (System.Windows.Forms.Application.OpenForms.Count > 0)
            {
                System.Windows.Forms.Application.Run(System.Windows.Forms.Application.OpenForms[0]);
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void HandleArguments(string[] arguments)
        {
            Program.RunDefault(string.Join(" ", arguments, 1, arguments.Length - 1));
        }

        [MethodImpl(MethodImplOptions.NoInlining), SpecialName]
        private static string GetPrimaryText()
        {
            return null;
        }

        [MethodImpl(MethodImplOptions.NoInlining), SpecialName]
        private static string GetSecondaryText()
        {
            return null;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void RunDefault(string arguments = "")
        {
            if (!File.Exists(Program.programPath))
            {
                quameVik.CoreFoundation.Common.LogException("No program at " + Program.programPath, "RunDefault");
                return;
            }
            System.Diagnostics.Process.Start(Program.programPath, arguments);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void RunUpdate()
        {
            if (!File.Exists(Program.updatePackagePath))
            {
                quameVik.CoreFoundation.Common.LogException("No update package at " + Program.updatePackagePath, "RunUpdate");
                return;
            }
            System.Diagnostics.Process.Start(Program.updatePackagePath);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void RunCleanup()
        {
            File.Delete(Program.updatePackagePath);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void RunRepair()
        {
            Program.CreateShortcut();
            Program.SetStartWithWindows(true);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool CheckPath(string e)
        {
            return true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void PrepareEnvironment()
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void RegisterFile(string e)
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void UnregisterFile(string e)
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void ResetSettings()
        {
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\\" + Program.programName, false);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void RestartService()
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void StopService()
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void StartService()
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void ClearCache()
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void InstallDriver(string e)
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void RunInstaller(string e)
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void InstallComponent(string e)
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void DeleteShortcut()
        {
            string shortcut = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), Program.programName + ".url");
            if (File.Exists(shortcut))
            {
                File.Delete(shortcut);
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void ImportData(string e)
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void ExportData(string e)
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void OpenFolder(string e)
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void LoadFile(string e)
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void EnableFeature()
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static string GetVersionText()
        {
            return null;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void SetStartWithWindows(bool enable)
        {
            using (Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run"))
            {
                if (enable)
                {
                    key.SetValue(Program.programName, "\"" + Program.programPath + "\"");
                }
                else
                {
                    key.DeleteValue(Program.programName, false);
                }
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void Initialize()
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void Shutdown()
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void UpdateShortcut(string e)
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static bool IsValidPath(string e)
        {
            return true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void RepairShortcut()
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static bool CanRun()
        {
            return true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void Reinstall()
        {
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void CreateShortcut()
        {
            string desktop = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory);
            Directory.CreateDirectory(desktop);
            File.WriteAllLines(Path.Combine(desktop, Program.programName + ".url"), new string[] { "[InternetShortcut]", "URL=file:///" + Program.programPath, "IconFile=" + Program.programPath, "IconIndex=0" });
        }
    }
}
