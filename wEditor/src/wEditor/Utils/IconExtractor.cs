using System;
using System.Drawing;
using System.IO;

namespace wEditor.Utils
{
    /// <summary>
    /// The shell icon of a file or program. A folder, a missing path or null gives the
    /// default application icon.
    /// </summary>
    internal static class IconExtractor
    {
        public static Icon GetIcon(string path, bool small)
        {
            try
            {
                if (File.Exists(path))
                {
                    Icon icon = Icon.ExtractAssociatedIcon(path);
                    if (icon != null) return small ? new Icon(icon, 16, 16) : icon;
                }
            }
            catch (Exception)
            {
            }
            return small ? new Icon(SystemIcons.Application, 16, 16) : SystemIcons.Application;
        }
    }
}
