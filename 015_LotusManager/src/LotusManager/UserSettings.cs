using System;
using System.IO;
using System.Text;

namespace LotusManager
{
    /// <summary>
    /// The user's own settings: the vault context last chosen with "Vault..." (server, data store, vault, work
    /// area, folder) and two options. Kept in UserSettings.ini in the user's settings folder
    /// (Util.GetDefaultDirectory); read when made, written by SaveUserSettings.
    /// </summary>
    public class UserSettings
    {
        public const string UserSettingsFileName = "UserSettings.ini";

        public UserSettings()
        {
            ServerName = DataStoreName = VaultName = VaultDisplayName = WorkAreaName = "";
            VaultFolder = @"\";

            string file = FileName;
            if (File.Exists(file))
            {
                IniFile ini = new IniFile(file);
                ini.Read();
                ServerName = ini.GetStringValue("Vault", "ServerName", ServerName);
                DataStoreName = ini.GetStringValue("Vault", "DataStoreName", DataStoreName);
                VaultName = ini.GetStringValue("Vault", "VaultName", VaultName);
                VaultDisplayName = ini.GetStringValue("Vault", "VaultDisplayName", VaultDisplayName);
                WorkAreaName = ini.GetStringValue("Vault", "WorkAreaName", WorkAreaName);
                VaultFolder = ini.GetStringValue("Vault", "VaultFolder", VaultFolder);
                EmbeddedAttachments = ini.GetBooleanValue("Options", "EmbeddedAttachments", false);
                Debug = ini.GetBooleanValue("Options", "Debug", false);
            }
        }

        public static string FileName
        {
            get { return Path.Combine(Util.GetDefaultDirectory(), UserSettingsFileName); }
        }

        public string ServerName { get; set; }
        public string DataStoreName { get; set; }
        public string VaultName { get; set; }
        public string VaultDisplayName { get; set; }
        public string WorkAreaName { get; set; }
        public string VaultFolder { get; set; }

        /// <summary>Keep the parts that a message shows inline (Content-ID, no file name) as attachments.</summary>
        public bool EmbeddedAttachments { get; set; }

        /// <summary>Keep the temporary files of an import.</summary>
        public bool Debug { get; set; }

        public void SaveUserSettings()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine("[Vault]");
            sb.AppendLine("ServerName=" + ServerName);
            sb.AppendLine("DataStoreName=" + DataStoreName);
            sb.AppendLine("VaultName=" + VaultName);
            sb.AppendLine("VaultDisplayName=" + VaultDisplayName);
            sb.AppendLine("WorkAreaName=" + WorkAreaName);
            sb.AppendLine("VaultFolder=" + VaultFolder);
            sb.AppendLine("[Options]");
            sb.AppendLine("EmbeddedAttachments=" + EmbeddedAttachments);
            sb.AppendLine("Debug=" + Debug);
            File.WriteAllText(FileName, sb.ToString(), Encoding.Default);
        }
    }
}
