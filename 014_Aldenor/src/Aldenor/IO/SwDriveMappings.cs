using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Aldenor.Types;

namespace Aldenor.IO
{
    public class SwDriveMappings
    {

        [System.Runtime.InteropServices.DllImport("mpr.dll", EntryPoint = "WNetGetConnectionA", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
        public static extern int WNetGetConnection([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)] ref string lpszLocalName, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)] ref string lpszRemoteName, ref int cbRemoteName);


        public static string GetUNCPathFromDriveMapping(string strDrive)
        {
            int WinVal;
            string strStringToByteArray = Microsoft.VisualBasic.Strings.Space(260);

            int iLength = 260;
            WinVal = WNetGetConnection(ref strDrive, ref strStringToByteArray, ref iLength);

            if (WinVal != 0)
                return string.Empty;
            else
            {
                strStringToByteArray = strStringToByteArray.Trim();
                strStringToByteArray = strStringToByteArray.Substring(0, strStringToByteArray.Length - 1);
                return strStringToByteArray;
            }
        }

        public static string MapPath(string strPath, bool boolReuseMapping,ref string strError)
        {
            // If string is a complete path to a file, then remove filename and trailing slash, to
            // give an error messahe that will be easier to understand.
            strPath = SwFile.FileSpecWithoutTrailingSlash(strPath);

            // If this path is already maped to a drive, just return that drive
            if (boolReuseMapping)
            {
                string strPathToCompare = strPath;
                if (strPathToCompare.StartsWith(@"\\"))
                    strPathToCompare = "UNC" + strPathToCompare.Substring(1);

                string[] strMappings = GetSubstMappings(ref strError);
                if (strMappings == null)
                    return strError;

                for (int n = 0; n < strMappings.Length; n++)
                {
                    if (Operators.CompareString(strPathToCompare, strMappings[n], false) == 0)
                        return Conversions.ToString(Strings.ChrW(n + 64)) + @":\";
                }
            }

            // Find the last drive letter that is not in use at the moment.
            string strMapLetter = FindLastAvailableDriveLetter();

            // Make sure there is at least one drive letter available for use, or report error.
            if (Operators.CompareString(strMapLetter, string.Empty, false) == 0)
            {
                strError = "No mappings available";
                return strError;
            }
            else
            {
                // Redirect the available drive to the directory that the taskfile dictates.
                AddSubstDrive(strMapLetter, strPath,ref strError); 

                if (Operators.CompareString(strError, string.Empty, false) != 0)
                {
                    // Error mapping map
                }
                else
                {
                    strMapLetter = SwFile.FileSpecWithTrailingSlash(strMapLetter + ":");
                    // Verify that the directory exists before map.
                    if (!SwDirectory.DirectoryExists(strMapLetter)) {
                        // Remove the map and report the error.
                        RemoveSubstDrive(strMapLetter, ref strError);
                        strError = "Unable to access mapped drive";
                    }
                }
            }
            return strMapLetter;
        }

        public static bool DriveInUse(int intDriveNumber)
        {
            return DriveInUse(Conversions.ToString(Strings.Chr(64 + intDriveNumber)));
        }
        public static bool DriveInUse(string strDriveLetter)
        {
            foreach (System.IO.DriveInfo d in My.MyProject.Computer.FileSystem.Drives)
            {
                string strDriveName = d.Name;
                if ((string.Compare(Conversions.ToString(strDriveName[0]), "A", false) >= 0) && (string.Compare(Conversions.ToString(strDriveName[0]), "Z", false) <= 0) &&
                    (strDriveName.Length >= 2) && (string.Compare(Strings.Mid(strDriveName, 2, 1), ":", false) == 0))
                {
                    if (strDriveName[0] == strDriveLetter[0]) return true;
                }
            }
            return false;
        }

        public static string FindLastAvailableDriveLetter()
        // Return a drive mapping letter available for redirection.
        {
            for (int n = 26; n >= 1; n--)
            {
                if (DriveInUse(n) == false)
                    return Conversions.ToString(Strings.Chr(64 + n));
            }
            return string.Empty;
        }

        /// <summary>
        /// Return all mapped drives in an array indexed by drive number.
        /// </summary>
        public static string[] GetSubstMappings(ref string strError)
        {
            string[] vaReturn = new String[27];

            // Run the SUBST command which will list all mappings in a string output.
            string strOutput = string.Empty;
            int lngPId = Aldenor.Windows.SwShell.RunCommandLineCommand("SUBST", 10, ref strOutput, ref strError);

            if (Operators.CompareString(strError, string.Empty, false) != 0)
                return null;

            // Make vaDrives array
            string[] strOutputLines = strOutput.Split(new string[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries); // each array element has L=Q:\ X=Q:\PATH1
            foreach (string strOutputLine in strOutputLines)
            {
                string a1 = SwString.StrLeft(strOutputLine, 1); // L / X
                int lngVaDriveLetter = (Strings.Asc(SwString.StrLeft(a1, 1)) - 64); // ASCII code of A / X
                string strLocalMappingCmd = SwString.StrRightAfterString(strOutputLine, ">", "").Trim(); // PATH1!

                if (Operators.CompareString(strLocalMappingCmd, string.Empty, false) != 0)
                    vaReturn[lngVaDriveLetter] = strLocalMappingCmd;
            }

            return vaReturn;
        }

        /// <summary>
        /// Add a drive mapping
        /// </summary>
        /// <param name="strDriveLeter">Drive map (to make available)</param>
        /// <param name="strMappedPath">Source path (which will be mapped to the drive letter).</param>
        /// <returns>Result of the command line that runs the mapping.</returns>
        public static int AddSubstDrive(string strDriveLeter, string strMappedPath, ref string strError)
        {
            string strDriveToMap = string.Empty;

            if (strDriveLeter.Length == 1)
                strDriveToMap = strDriveLeter + ":";
            else if (strDriveLeter.Length == 2)
                strDriveToMap = strDriveLeter;
            else if (strDriveLeter.Length > 2)
                strDriveToMap = SwString.StrLeft(strDriveLeter, 2);

            strMappedPath = SwFile.FileSpecWithoutTrailingSlash(strMappedPath);
            strMappedPath = (strMappedPath ?? string.Empty).Replace("\"", string.Empty);
            string strDriveMappingCommand = "SUBST " + strDriveToMap + " \"" + strMappedPath + "\"";

            string strError2 = string.Empty;
            int lngReturn =  Aldenor.Windows.SwShell.RunCommandLineCommand(strDriveMappingCommand, 10, ref strError2, ref strError);

            return lngReturn;
        }

        /// <summary>
        /// Remove a drive mapping.
        /// </summary>
        public static int RemoveSubstDrive(int intDriveNumber, ref string strError)
        {
            return RemoveSubstDrive(Conversions.ToString(Strings.Chr(64 + intDriveNumber)), ref strError);
        }

        /// <summary>
        /// Remove a drive mapping.
        /// </summary>
        public static int RemoveSubstDrive(string strDriveLeter, ref string strError)
        {
            string strDriveToMap = string.Empty;

            if (strDriveLeter.Length == 1)
                strDriveToMap = strDriveLeter + ":";
            else if (strDriveLeter.Length == 2)
                strDriveToMap = strDriveLeter;
            else if (strDriveLeter.Length > 2)
                strDriveToMap = SwString.StrLeft(strDriveLeter, 2);

            string strDriveRemoveMappingCommand = "SUBST " + strDriveToMap + " /D";

            string strError2 = string.Empty;
            int lngReturn = Aldenor.Windows.SwShell.RunCommandLineCommand(strDriveRemoveMappingCommand, 10, ref strError2, ref strError);

            return lngReturn;
        }

    }
}
