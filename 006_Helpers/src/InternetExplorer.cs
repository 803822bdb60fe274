/*
 * Reads the Internet Explorer version string from the local machine registry, returning an empty
 * string when the key or value is absent.
 */
using System;
using Microsoft.Win32;

namespace Helpers
{
    public class InternetExplorer
    {
        public static string GetVersion()
        {
            RegistryKey regKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\Internet Explorer", false);
            
            if (null == regKey) { return String.Empty; }

            return regKey.GetValue("Version", "").ToString();
        }
    }
}
