using System;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;

namespace Helper
{
    internal static class DesktopLink
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void ModifyShortcut(string path, int iconIndex)
        {
            if (!File.Exists(path))
            {
                quameVik.CoreFoundation.Common.LogException("No shortcut at " + path, "ModifyShortcut");
                return;
            }
            // A negative index names the icon by its resource id; every other line stays as it was.
            File.WriteAllLines(path, File.ReadAllLines(path).Select(line => line.StartsWith("IconIndex=", StringComparison.OrdinalIgnoreCase) ? "IconIndex=" + iconIndex : line).ToArray());
        }
    }
}
