using System;
using System.Linq;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic.CompilerServices;

namespace Aldenor.IO
{
    public class SwStream
    {
        public static System.IO.Stream LoadFromAssembly(string strResourceName, [Optional, DefaultParameterValue("")] ref string strError)
        {
            System.IO.Stream iS;

            // Try to load it from the executing assembly
            iS = LoadFromAssembly(System.Reflection.Assembly.GetExecutingAssembly(), strResourceName, ref strError);
            if (iS != null)
                return iS;

            // Try to load it from the calling assembly 
            iS = LoadFromAssembly(System.Reflection.Assembly.GetCallingAssembly(), strResourceName, ref strError);
            if (iS != null)
                return iS;

            // Try to load it from the entry assembly - The .exe tha started this all off
            iS = LoadFromAssembly(System.Reflection.Assembly.GetEntryAssembly(), strResourceName, ref strError);
            if (iS != null)
                return iS;

            // Unable to find it
            return null;
        }

        public static System.IO.Stream LoadFromAssembly(System.Reflection.Assembly assem, string strResourceName, [Optional, DefaultParameterValue("")] ref string strError)
        {
            try
            {
                string[] aNames = assem.GetManifestResourceNames();
                // See if the resource exists in the assembly's manifest
                string[] aNames2 = assem.GetManifestResourceNames();
                foreach (string sName in aNames2)
                {
                    if (sName.ToLower().EndsWith("." + strResourceName.ToLower()))
                    {
                        // Yep, so return it
                        return assem.GetManifestResourceStream(sName);
                    }
                }
            }
            catch (Exception ex)
            {
                strError = ex.Message;
                return null;
            }

            return null;
        }
    }
}
