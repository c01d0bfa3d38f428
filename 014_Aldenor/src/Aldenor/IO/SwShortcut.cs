/*
 * Checks for and creates .lnk shortcut files in the current user's desktop folder through the
 * Windows Script Host COM objects. Both methods find the desktop the same way, by asking
 * WshShell.SpecialFolders for "Desktop", and build the file path as desktop path, backslash, name
 * and ".lnk". A name passed to ShortcutExists therefore matches the file
 * CreateShortcutToFolderOnDesktop writes.
 */
using IWshRuntimeLibrary;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.IO;

namespace Aldenor.Io
{
    public class SwShortcut
    {

        public static bool ShortcutExists(string strShortcutName)
        {
            WshShell WshShell = new WshShellClass();

            // Retrieve the path of the desktop
            object desktopFolder = "Desktop";
            string DesktopPath = Conversions.ToString(WshShell.SpecialFolders.Item(ref desktopFolder));

            if (System.IO.File.Exists(DesktopPath + @"\"  + strShortcutName + ".lnk") == true)
                return true;
            else {
                return false;
            }
        }

        public static bool CreateShortcutToFolderOnDesktop(string strShortcutName, string strShortcutTargetFullPath, string strDescription)
        {
            
            try {
                WshShell WshShell = new WshShellClass();
                        
                // Retrieve the path of the desktop
                object desktopFolder = "Desktop";
                string DesktopPath = Conversions.ToString(WshShell.SpecialFolders.Item(ref desktopFolder));

                // Create the shortcut
                IWshShortcut SampleShortcut;
                SampleShortcut = (IWshShortcut)WshShell.CreateShortcut(DesktopPath + @"\"  + strShortcutName + ".lnk");

                // Set the properties
                SampleShortcut.TargetPath = strShortcutTargetFullPath;
                // Window style 1 opens the target in a normal window; the working directory is set
                // to the target itself.
                SampleShortcut.WindowStyle = 1;
                SampleShortcut.Description = strDescription;
                SampleShortcut.WorkingDirectory = strShortcutTargetFullPath;
                SampleShortcut.Save();

                // Release the shortcut
                SampleShortcut = null;

                return true;
            }
            catch (Exception) {
                return false;
            }
        }
    }
}
