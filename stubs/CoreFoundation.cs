// Stand-in for the quameVik.CoreFoundation library that the program's maker ships apart:
// only the members that this project calls.
using System;
using System.Reflection;

namespace quameVik.CoreFoundation
{
    public enum RunType
    {
        Helper,
        Other
    }

    public static class Folder
    {
        public static string AppFolder
        {
            get { return AppDomain.CurrentDomain.BaseDirectory; }
        }

        public static RunType AppType
        {
            get
            {
                Assembly entry = Assembly.GetEntryAssembly();
                return entry != null && entry.GetName().Name == "Helper" ? RunType.Helper : RunType.Other;
            }
        }
    }

    public static class Common
    {
        public static void LogException(string message)
        {
            Console.Error.WriteLine(message);
        }

        public static void LogException(string message, string source)
        {
            Console.Error.WriteLine(source + ": " + message);
        }
    }
}
