using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Xml.Linq;
using Xunit;

namespace ZenvaNix.SetupManager.Tests
{
    /// <summary>
    /// Runs ZenvaNix.SetupManager.exe under Mono with a home of its own (Mono keeps HKCU under
    /// ~/.mono/registry). What it starts through the shell is the opener stand-in
    /// (stubs/xdg-open), linked in at the welcome workbook's and the scripts' paths: Mono starts
    /// such a file itself, and the stand-in records the path.
    /// </summary>
    public class SetupManagerTests : IDisposable
    {
        private const string SystemPassCode = "<SYSTEM_PASS_CODE>";
        private static readonly string Opener = FindUp("stubs/xdg-open");
        private static readonly string Welcome = "/usr/share/JALRARENTechnologies/ZenvaNix/Welcome.xlsm";
        private static readonly string RegisterScript = "/ZenvaNix/RegisterUser_ZenvaNix.bat";
        private static readonly string UnregisterScript = "/ZenvaNix/UnregisterUser_ZenvaNix.bat";
        /// <summary>
        /// xUnit creates a new instance for each test, so each test gets a fresh home directory and
        /// starts with no registry values and no log.
        /// </summary>
        private readonly string home = Path.Combine(Path.GetTempPath(), "setupmanager-" + Guid.NewGuid().ToString("N"));
        private readonly string log;

        public SetupManagerTests()
        {
            Directory.CreateDirectory(home);
            log = Path.Combine(home, "opened.log");
            foreach (var path in new[] { Welcome, RegisterScript, UnregisterScript })
            {
                Directory.CreateDirectory(Path.GetDirectoryName(path));
                // Existing files are left in place. Creating a link at these absolute paths needs
                // write access to /usr/share and /ZenvaNix.
                if (!File.Exists(path))
                {
                    Process.Start("ln", string.Format("-sf \"{0}\" \"{1}\"", Opener, path)).WaitForExit();
                }
            }
        }

        public void Dispose()
        {
            // Deleting the home directory removes that test's registry values and log. The links
            // outside home are kept.
            Directory.Delete(home, true);
        }

        [Fact]
        public void NoArgumentAndOpenWelcomeFile_HandTheWelcomeWorkbookToTheShell()
        {
            Run();
            Run("OPENWELCOMEFILE");
            Assert.Equal(new[] { Welcome, Welcome }, Opened());
        }

        [Fact]
        public void RegisterUdf_StartsTheRegisterScriptOnlyTheFirstTime()
        {
            Run("REGISTERUDF");
            Assert.Equal("true", ReadValue("RegisterUDF"));
            Run("registerudf");
            // The lowercase action is still recognised, but RegisterUDF is already "true", so the
            // script is not started a second time.
            Assert.Equal(new[] { RegisterScript }, Opened());
        }

        [Fact]
        public void FixUdf_RegistersAgainThenOpensTheWelcomeWorkbook()
        {
            Run("REGISTERUDF");
            Run("FIXUDF");
            // Both lists are sorted because the scripts are started without waiting, so the order
            // of the log lines is not fixed.
            Assert.Equal(new[] { RegisterScript, RegisterScript, Welcome }.OrderBy(p => p), Opened().OrderBy(p => p));
        }

        [Fact]
        public void UnregisterUdf_StartsTheUnregisterScript()
        {
            Run("UNREGISTERUDF");
            Assert.Equal(new[] { UnregisterScript }, Opened());
        }

        [Fact]
        public void Upgrade_StoresTheUsernameEncryptedAsTheAddinDecryptsIt()
        {
            Run("UPGRADE");
            // With no stored Username, the value read back is "", whether the key holds an empty
            // string or has no value at all.
            Assert.Equal("", ReadValue("Username"));

            WriteValue("Username", "someone@example.com");
            Run("UPGRADE");
            Assert.Equal("someone@example.com", Decrypt(ReadValue("Username"), SystemPassCode));
        }

        [Fact]
        public void AnyOtherAction_DoesNothing()
        {
            Run("SOMETHINGELSE");
            Assert.Empty(Opened());
            // No .mono directory means the action wrote no registry key.
            Assert.False(Directory.Exists(Path.Combine(home, ".mono")));
        }

        private void Run(params string[] args)
        {
            var exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ZenvaNix.SetupManager.exe");
            var info = new ProcessStartInfo("mono", "\"" + exe + "\" " + string.Join(" ", args)) { UseShellExecute = false };
            // Mono keeps HKCU under $HOME/.mono, so this override confines registry writes to the
            // temporary home.
            info.EnvironmentVariables["HOME"] = home;
            info.EnvironmentVariables["XDG_OPEN_LOG"] = log;
            using (var process = Process.Start(info))
            {
                process.WaitForExit();
            }
        }

        private string[] Opened()
        {
            // the scripts are started without waiting for them
            System.Threading.Thread.Sleep(500);
            return File.Exists(log) ? File.ReadAllLines(log) : new string[0];
        }

        /// <summary>
        /// Mono keeps each registry key as a values.xml file under ~/.mono/registry.
        /// </summary>
        private string ValuesFile
        {
            get { return Path.Combine(home, ".mono", "registry", "CurrentUser", "software", "jalrarentechnologies", "zenvanix", "values.xml"); }
        }

        private string ReadValue(string name)
        {
            if (!File.Exists(ValuesFile))
            {
                return "";
            }
            // The values file is expected to have a root element with one <value name="..."> child
            // per registry value.
            var value = XDocument.Load(ValuesFile).Root.Elements("value").FirstOrDefault(v => (string)v.Attribute("name") == name);
            return value == null ? "" : value.Value;
        }

        private void WriteValue(string name, string value)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(ValuesFile));
            // Saving replaces the whole file, so after this call Username is the key's only value.
            new XDocument(new XElement("values", new XElement("value", new XAttribute("name", name), new XAttribute("type", "string"), value))).Save(ValuesFile);
        }

        /// <summary>
        /// The add-in's Common.DecryptString, written out: AES/ECB with the MD5-built key.
        /// </summary>
        private static string Decrypt(string input, string pass)
        {
            using (var aes = new RijndaelManaged())
            using (var md5 = new MD5CryptoServiceProvider())
            {
                // Worked layout of the key: hash bytes 0–15 go to key[0..15], then bytes 0–15
                // again go to key[15..30]. key[15] therefore ends up holding hash[0], and key[31]
                // stays 0.
                var key = new byte[32];
                var hash = md5.ComputeHash(Encoding.ASCII.GetBytes(pass));
                Array.Copy(hash, 0, key, 0, 16);
                Array.Copy(hash, 0, key, 15, 16);
                aes.Key = key;
                aes.Mode = CipherMode.ECB;
                var values = Convert.FromBase64String(input);
                // RijndaelManaged defaults to PKCS7 padding, which TransformFinalBlock removes
                // before the bytes are read as ASCII.
                return Encoding.ASCII.GetString(aes.CreateDecryptor().TransformFinalBlock(values, 0, values.Length));
            }
        }

        private static string FindUp(string relative)
        {
            // Trimming the trailing '/' makes GetDirectoryName return the real parent of a base
            // directory that ends in a slash. The loop climbs until no parent remains.
            for (var dir = AppDomain.CurrentDomain.BaseDirectory; dir != null; dir = Path.GetDirectoryName(dir.TrimEnd('/')))
            {
                if (File.Exists(Path.Combine(dir, relative)))
                {
                    return Path.Combine(dir, relative);
                }
            }
            throw new FileNotFoundException(relative);
        }
    }
}
