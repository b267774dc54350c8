/*
 * Picks the user-interface language from the registry, sets up log4net, and then imports .eml
 * files from the folder named by the first command-line argument. Main controls startup and the
 * order of the steps, because the language must be set before any localized resource string is
 * read. The steps after that depend on the folder and on the MailProcessor: a vault connection is
 * tried, then either an unattended batch import runs or the main form is shown. Afterwards the
 * processor is disposed and leftover .eml files are deleted. Unhandled exceptions on the UI thread
 * or in the AppDomain are logged, shown to the user, and end the application.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.IO;

namespace LotusManager
{
  static class Program
  {
    /// <summary>
    /// One logger shared by all static methods here; it writes nothing until InitLogging has
    /// configured log4net.
    /// </summary>
    private static readonly log4net.ILog log = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType);

    /// <summary>
    /// Het hoofdpunt voor de toepassing.
    /// </summary>
    [STAThread]
    static void Main(string[] args)
    {
      // Only one instance may run; a second launch brings the first instance forward and exits
      // before any setup.
      if (SingleApplication.IsAlreadyRunning())
      {
        SingleApplication.SwitchToCurrentInstance();
        return;
      }

      // The language is set before logging so the start-up message and all later resource strings
      // use the selected culture.
      SetTeldavioLanguage();
      InitLogging();

      //Custom exception handling
      AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(CurrentDomain_UnhandledException);
      // Both handlers are registered before any form or vault work, so failures after this point
      // are logged and shown rather than silently crashing.
      Application.ThreadException += new System.Threading.ThreadExceptionEventHandler(Application_ThreadException);

      Application.EnableVisualStyles();
      Application.SetCompatibleTextRenderingDefault(false);
      // With no arguments the folder is empty, which EmlFolderExists reports as missing, so the
      // error branch runs.
      string e_eml_folder = args.Length > 0 ? args[0] : "";
      if (EmlFolderExists(ref e_eml_folder))
      {
        MailProcessor mailProcessor = new MailProcessor();
        UserSettings currentUserSettings = new UserSettings();

        // A failed connection is only logged and shown; execution continues to the import decision
        // with the same processor.
        try
        {
          mailProcessor.ConnectToVault(currentUserSettings.ServerName, currentUserSettings.DataStoreName,
                                       currentUserSettings.VaultName, currentUserSettings.VaultDisplayName,
                                       currentUserSettings.WorkAreaName, currentUserSettings.VaultFolder);
        }
        catch (Exception ex)
        {
          log.Warn(ex);
          MessageBox.Show(ex.Message, LotusManagerUI.Properties.Resources.StartUp_VaultConnectError, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }
        // The processor decides whether the document-type dialog is skipped; if it is, files are
        // imported without any window, otherwise the main form runs until closed.
        if (mailProcessor.SkipDocTypesDialog)
        {
          mailProcessor.UnattendedBatchImport(e_eml_folder, currentUserSettings.EmbeddedAttachments);
        }
        else
        {
          Application.Run(new LotusManagerUI.LotusManagerMainForm(mailProcessor, e_eml_folder));
        }
        // This runs only after Application.Run returns or the batch import finishes, so the
        // processor is released before the temporary files are removed.
        mailProcessor.Dispose();
        CleanUpFolder(e_eml_folder);
      }
      else
      {
        log.Error(LotusManagerUI.Properties.Resources.StartUp_NoEmlFolder);
        MessageBox.Show(LotusManagerUI.Properties.Resources.StartUp_NoEmlFolder, LotusManagerUI.Properties.Resources.StartUp_DataIncomplete, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
      }
    }

    /// <summary>
    /// Checks if the temporary folder used to transfer emails to Meridian exists. Which normally should.
    /// </summary>
    /// <param name="emlFolder"></param>
    /// <returns></returns>
    private static bool EmlFolderExists(ref string emlFolder)
    {
      // The result is true only when Directory.Exists finds the path, so an empty or null string
      // gives false.
      bool exists = true;
      if (!Directory.Exists(emlFolder))
      {
        exists = false;
      }
      return exists;
    }

    /// <summary>
    /// Deletes all leftover temporary .eml files in case of errors during the import process.
    /// </summary>
    private static void CleanUpFolder(string emlFolder)
    {
      // The guard is needed because this also runs after a failed vault connection, and the folder
      // could have been removed in the meantime.
      if (!string.IsNullOrEmpty(emlFolder) && Directory.Exists(emlFolder))
      {
        // Only files directly in the folder are matched, and the extension test ignores case:
        // "A.EML" is deleted, "a.eml.bak" is kept.
        string[] emails = Directory.GetFiles(emlFolder).Where(f => f.EndsWith(".eml", StringComparison.OrdinalIgnoreCase)).ToArray();
        foreach (string filename in emails)
        {
          try
          {
            // Each file is deleted in its own try, so one locked file does not stop the others
            // from being removed.
            File.Delete(filename);
          }
          catch
          {
            //if there is a problem deleting then ignore
          }
        }
      }
    }

    /// <summary>
    /// Loads log4net settings from a file named in app settings or from an embedded default, then
    /// moves file appenders to a Logs folder; any exception is swallowed, so startup continues
    /// without logging.
    /// </summary>
    private static void InitLogging()
    {
      string LogFile = "";
      try
      {
        // The configured name is resolved against the directory of the entry executable, not the
        // current working directory.
        object configValue = System.Configuration.ConfigurationManager.AppSettings["LogConfigFileName"];
        if (configValue != null)
        {
          LogFile = Path.Combine(Path.GetDirectoryName(new Uri(System.Reflection.Assembly.GetEntryAssembly().GetName().CodeBase).LocalPath),
            configValue.ToString());
        }
        // When the key is absent, LogFile stays empty and File.Exists is false, so the embedded
        // configuration is used.
        if (File.Exists(LogFile))
        {
          log4net.Config.XmlConfigurator.Configure(new FileInfo(LogFile));
        }
        else
        {
          //This will use the default log4net config embedded in the LotusManagerUI project
          log4net.Config.XmlConfigurator.Configure(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("LotusManagerUI.DefaultLogConfig.xml"));
        }
        // Appenders are only redirected when at least one level is enabled; otherwise there is
        // nothing to write.
        if (log.IsDebugEnabled ||
          log.IsErrorEnabled ||
          log.IsFatalEnabled ||
          log.IsInfoEnabled ||
          log.IsWarnEnabled)
        {
          SetLogFiles();
        }

        log.Info(LotusManagerUI.Properties.Resources.Program_AppStart);
      }
      catch
      {
      }
    }

    /// <summary>
    /// Redirects the file appenders to the Logs directory, next to the executable or in the application data folder
    /// when the executable location is not writable.
    /// </summary>
    private static void SetLogFiles()
    {
      String tempLog;
      // The start location is the directory of the entry executable, derived from its code base
      // URI.
      string logFolder = Path.GetDirectoryName(new Uri(System.Reflection.Assembly.GetEntryAssembly().GetName().CodeBase).LocalPath);
      // Example: if the executable folder is not writable, logs go to
      // ApplicationData\AppOutputDirectory\Logs instead of the executable folder's Logs subfolder.
      if (!Util.IsWriteAllowed(logFolder))
      {
        logFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
        logFolder = Path.Combine(logFolder, Util.AppOutputDirectory);
      }
      logFolder = Path.Combine(logFolder, "Logs");
      foreach (log4net.Appender.IAppender appender in log4net.LogManager.GetRepository().GetAppenders())
      {
        if (appender is log4net.Appender.FileAppender)
        {
          log4net.Appender.FileAppender fa = (log4net.Appender.FileAppender)appender;
          // Only the bare file name is kept, so the later existence check and delete resolve it
          // against the process working directory.
          tempLog = Path.GetFileName(fa.File);  //save current log file name
          fa.File = Path.Combine(logFolder, Path.GetFileName(fa.File));
          // ActivateOptions makes the appender reopen at the new path; setting File alone does not
          // switch the open file.
          fa.ActivateOptions();
          if (File.Exists(tempLog))
          {
            try
            {
              File.Delete(tempLog);
            }
            catch
            {
              //if there is a problem deleting then ignore
            }
          }
        }
      }
    }

    /// <summary>
    /// Handle unhandeled winforms exceptions
    /// </summary>
    static void Application_ThreadException(object sender, System.Threading.ThreadExceptionEventArgs e)
    {
      // The error is logged before the message box, so it is recorded even if the user never
      // closes the dialog.
      log.Error(e.Exception.Message, e.Exception);
      log.Error(LotusManagerUI.Properties.Resources.Program_AppStop);
      MessageBox.Show(e.Exception.Message, LotusManagerUI.Properties.Resources.Program_AppUnexpectedError, MessageBoxButtons.OK, MessageBoxIcon.Error);
      // Every UI-thread exception ends the application after the user is told.
      Application.Exit();
    }

    /// <summary>
    /// Handle other unhandled exceptions
    /// </summary>
    static void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
    {
      // ExceptionObject need not be an Exception; in that case only the stop message is logged and
      // no dialog is shown.
      Exception excp = e.ExceptionObject as Exception;
      if (excp != null)
      {
        log.Error(excp.Message, excp);
        MessageBox.Show(excp.Message, LotusManagerUI.Properties.Resources.Program_AppUnexpectedError, MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
      log.Error(LotusManagerUI.Properties.Resources.Program_AppStop);
      Application.Exit();
    }

    /// <summary>
    /// Checks if a Teldavio product is installed on the machine and set Thread.Culture info to match the language the 
    /// product was installed in.
    /// Does nothing if no Teldavio product found.
    /// </summary>
    private static void SetTeldavioLanguage()
    {
      // Any registry failure leaves the thread cultures as they were.
      try
      {
        //get the name of the Teldavio product.
        string keyname = "SOFTWARE\\Teldavio\\AutoManager Meridian\\CurrentVersion";
        string language = "";
        // The machine-wide key names the active product, and its CurrentVersion subkey is read
        // next; a missing key or value falls back to the default product name.
        using (Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\Teldavio", false))
        {
          string product = "AutoManager Meridian";  //If for some reason we can't get the actual product name, then go with this.
          if (key != null)
          {
            product = key.GetValue("Active Product", "AutoManager Meridian").ToString();
          }
          keyname = "SOFTWARE\\Teldavio\\" + product + "\\CurrentVersion";
        }

        //Now get the language from the Teldavio Product
        using (Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyname, false))
        {
          if (key != null)
          {
            language = key.GetValue("Language", "").ToString();
          }
          if (key == null || String.IsNullOrEmpty(language))
          {
            using (Microsoft.Win32.RegistryKey key1 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keyname, false))
            {
              if (key1 != null)
              {
                language = key1.GetValue("Language", "").ToString();
              }
            }
          }
        }

        if (!String.IsNullOrEmpty(language))
        {
          string culture = "";
          // The code is trimmed and upper-cased first, so " nlb " gives "nl-BE"; any code not
          // listed leaves culture empty and nothing changes.
          switch (language.Trim().ToUpper())
          {
            case "CHT":
              culture = "zh-TW";
              break;
            case "CHS":
              culture = "zh-Hans";
              break;
            case "NLD":
              culture = "nl-NL";
              break;
            case "NLB":
              culture = "nl-BE";
              break;
            case "ENU":
              culture = "en-US";
              break;
            case "ENG":
              culture = "en-GB";
              break;
            case "FIN":
              culture = "fi-FI";
              break;
            case "FRE":
              culture = "fr-FR";
              break;
            case "FRB":
              culture = "fr-BE";
              break;
            case "FRC":
              culture = "fr-CA";
              break;
            case "GER":
              culture = "de-DE";
              break;
            case "DES":
              culture = "de-CH";
              break;
            case "ELL":
              culture = "el-GR";
              break;
            case "HEB":
              culture = "he-IL";
              break;
            case "ITA":
              culture = "it-IT";
              break;
            case "ITS":
              culture = "it-CH";
              break;
            case "JAP":
              culture = "ja-JP";
              break;
            case "HAN":
              culture = "ko-KR";
              break;
            case "BRA":
              culture = "pt-BR";
              break;
            case "PTG":
              culture = "pt-PT";
              break;
            case "PLK":
              culture = "pl-PL";
              break;
            case "RUS":
              culture = "ru-RU";
              break;
            case "ESP":
              culture = "es-ES";
              break;
            case "ESM":
              culture = "es-MX";
              break;
            case "SVE":
              culture = "sv-SE";
              break;
          }

          if (!String.IsNullOrEmpty(culture))
          {
            //Set cultures and overrides to all be the same language
            System.Threading.Thread.CurrentThread.CurrentCulture =
                new System.Globalization.CultureInfo(culture, false);
            System.Threading.Thread.CurrentThread.CurrentUICulture =
                new System.Globalization.CultureInfo(culture, false);
          }
        }
      }
      catch (Exception)
      {
        //If the registry cannot be read, keep the default culture
      }
    }


  }
}
