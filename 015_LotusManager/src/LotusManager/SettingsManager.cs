using System;
using System.IO;
using System.Reflection;
using log4net;

namespace LotusManager
{
    /// <summary>
    /// Reads the program's settings from LotusManager.ini: the copy in the user's settings folder
    /// (Util.GetDefaultDirectory) when there is one, else the one next to the program. Without a file the
    /// defaults of ApplicationSettings stay.
    /// </summary>
    public class SettingsManager
    {
        public const string IniFileName = "LotusManager.ini";

        private static readonly ILog log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);

        public SettingsManager()
        {
            ApplicationSettings = new ApplicationSettings();

            string file = Path.Combine(Util.GetDefaultDirectory(), IniFileName);
            if (!File.Exists(file))
            {
                file = Path.Combine(Path.GetDirectoryName(new Uri(Assembly.GetExecutingAssembly().GetName().CodeBase).LocalPath), IniFileName);
            }
            if (!File.Exists(file))
            {
                log.Warn(String.Format("{0} {1}", LotusManagerUI.Properties.Resources.Settings_IniFileNotFound, file));
                return;
            }
            log.Info(String.Format("{0} {1}", LotusManagerUI.Properties.Resources.MailProcessor_ReadConfigBeginMsg, file));
            IniFile ini = new IniFile(file);
            ini.Read();
            ApplicationSettings.Read(ini);
            log.Info(LotusManagerUI.Properties.Resources.MailProcessor_ReadConfEndMsg);
        }

        public ApplicationSettings ApplicationSettings { get; private set; }
    }
}
