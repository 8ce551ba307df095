/*
 * Command-line entry point for setup tasks: the first argument picks an action, matched
 * case-insensitively, and with no arguments the welcome workbook is opened. Registration and
 * unregistration each start a batch file under Program Files in a hidden window. A flag in the
 * current user's registry hive limits automatic registration to one run per user. Upgrade
 * re-encrypts a stored user name in place, and every action swallows its own exceptions, so the
 * process exits quietly whatever fails.
 */
using System;
using Microsoft.Win32;
using JALRAREN.Common.Extensions;
using ZenvaNix.SetupManager.Helpers;

namespace ZenvaNix.SetupManager
{
    class Program
    {
        static void Main(string[] args)
        {
            if (args.Length > 0)
            {
                string action = args[0];

                // An unrecognised action falls to default and does nothing. FIXUDF registers
                // unconditionally, while REGISTERUDF goes through the once-only flag check in
                // RunOnce.
                switch (action.ToUpper())
                {
                    case "OPENWELCOMEFILE":
                        OpenWelcomeFile();
                        break;
                    case "REGISTERUDF":
                        RunOnce();
                        break;
                    case "FIXUDF":
                        RegisterUDF();
                        OpenWelcomeFile();
                        break;
                    case "UNREGISTERUDF":
                        UnregisterUDF();
                        break;
                    case "UPGRADE":
                        Upgrade();
                        break;
                    default:
                        break;
                }
            }
            else
            {
                // Open welcome file
                OpenWelcomeFile();
            }            
        }

        private static void OpenWelcomeFile()
        {
            // Builds the path Welcome.xlsm under the common application data folder, and
            // Process.Start opens it with whichever application is associated with .xlsm.
            string welcomeFilePath = String.Format("{0}\\{1}\\{2}.xlsm",
                        Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                        "JALRARENTechnologies\\ZenvaNix", "Welcome");
            try
            {
                System.Diagnostics.Process.Start(welcomeFilePath);
            }
            catch
            {
                // If the link was not generated, it is most likely due to a user who canceled the UAC prompt
                // -no files have been modified at this point, so this is a recoverable, non-blocking exception.
            }
        }

        private static void RunOnce()
        {
            try
            {
                //Check to see if registration is required                
                string isReg = RegistryHelper.GetValue("SOFTWARE\\JALRARENTechnologies\\ZenvaNix\\", "RegisterUDF");
                // GetValue returns an empty string when the flag or its key is missing, so
                // registration runs only in that case, and any stored value, not only "true",
                // skips it. The flag is written as soon as RegisterUDF returns, without waiting
                // for the batch file to finish.
                if (isReg.IsNullOrEmpty())
                {                   
                        RegisterUDF();
                        RegistryHelper.SetValue("SOFTWARE\\JALRARENTechnologies\\ZenvaNix\\", "RegisterUDF", "true");                      
                }
            }
            catch
            {
            }

        }

        private static void RegisterUDF()
        {
            try
            {
                string batPath = String.Format("{0}\\{1}\\{2}.bat",
                    Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles),
                    "ZenvaNix", "RegisterUser_ZenvaNix");

                System.Diagnostics.ProcessStartInfo startInfo = new System.Diagnostics.ProcessStartInfo();
                // Process.Start returns without waiting, so the batch file keeps running after
                // this method ends, and the hidden window keeps it out of sight.
                startInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
                startInfo.FileName = batPath;

                System.Diagnostics.Process.Start(startInfo);                
            }
            catch
            {

            }
        }

        private static void UnregisterUDF()
        {
            try
            {
                // Same launch as RegisterUDF, but it starts the unregister batch file instead.
                string batPath = String.Format("{0}\\{1}\\{2}.bat",
                    Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles),
                    "ZenvaNix", "UnregisterUser_ZenvaNix");

                System.Diagnostics.ProcessStartInfo startInfo = new System.Diagnostics.ProcessStartInfo();
                startInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
                startInfo.FileName = batPath;

                System.Diagnostics.Process.Start(startInfo);
            }
            catch
            {

            }
        }


        private static void Upgrade()
        {
            try
            {
                string oldUsername = RegistryHelper.GetValue("SOFTWARE\\JALRARENTechnologies\\ZenvaNix\\", "Username");
                // Only a non-empty user name is rewritten, and its encrypted form replaces the
                // stored value under the same name.
                if (!oldUsername.IsNullOrEmpty())
                    RegistryHelper.SetValue("SOFTWARE\\JALRARENTechnologies\\ZenvaNix\\", "Username", JALRAREN.Common.Encryption.OldAES.Encrypt(oldUsername, "<SYSTEM_PASS_CODE>"));

            }
            catch
            {                 
                
            }
        }
    }
}
