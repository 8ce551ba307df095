/*
 * Reads, writes and deletes string values under HKEY_CURRENT_USER, opening and disposing a subkey
 * on each call. Failures never reach the caller: writes return false, reads return an empty string
 * and deletes do nothing.
 */
using System;
using Microsoft.Win32;
using Microsoft.Win32.SafeHandles;
using System.Security;

namespace ZenvaNix.SetupManager.Helpers
{
    public class RegistryHelper
    {
        private const string ZenvaNixKey = "SOFTWARE\\JALRARENTechnologies\\ZenvaNix";

        /// <summary>
        /// Opens the subkey for writing and creates it, along with any missing parent keys, when it
        /// is absent. Any exception, such as access being denied, makes the method return false.
        /// </summary>
        public static bool SetValue(string parent, string key, string value)
        {
            RegistryKey topKey = null;
            try
            {
                topKey = Registry.CurrentUser.OpenSubKey(parent, true);
                if (topKey == null)
                    topKey = Registry.CurrentUser.CreateSubKey(parent, RegistryKeyPermissionCheck.ReadWriteSubTree);
                using (topKey)
                {
                    topKey.SetValue(key, value);
                }
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Returns the stored value as text, or an empty string when the value is absent. A missing
        /// subkey makes OpenSubKey return null, and the exception from dereferencing it is also
        /// turned into an empty string.
        /// </summary>
        public static string GetValue(string node, string key)
        {
            string result;
            try
            {   
                using (RegistryKey pKey = Registry.CurrentUser.OpenSubKey(node, true))
                {
                    result = pKey.GetValue(key, "").ToString();
                }
            }
            catch (Exception)
            {                
                return "";
            }
            return result;
        }

        public static void DeleteValue(string node, string key)
        {
            try
            {                
                using (RegistryKey pKey = Registry.CurrentUser.OpenSubKey(node, true))
                {
                    // Throws when the value or the subkey does not exist, and the empty catch
                    // turns both cases into a no-op.
                    pKey.DeleteValue(key);
                }
            }
            catch (Exception)
            {

            }
        }
    }
}
