/*
 * Sets the current thread's UI culture from an app setting or from a language code stored in the
 * registry. SetLanguageByContext skips the lookup entirely when the "_BC_AMHook_" environment
 * variable is non-blank. Otherwise GetSelectedLanguage reads the "UICulture" app setting. When
 * that setting is missing or MERIDIAN, it tries the current-user registry key and then the
 * local-machine key, mapping codes through localeDictionary. A WINDOWS setting, or any failure,
 * leaves the existing culture in place.
 */
using System;
using System.Configuration;
using System.Globalization;
using System.Threading;
using Microsoft.Win32;

using log4net;
using System.Collections.Generic;

namespace FenveTor.AssetManagement.UICommon
{
  /// <summary>
  /// Helper class for AutoManager Meridian language setting.
  /// </summary>
  public sealed class LanguageSelector
  {
    /// <summary>
    /// Logger object.
    /// </summary>
    private static readonly ILog logger = LogManager.GetLogger(typeof(LanguageSelector));

    private static readonly string meridianCulture = "MERIDIAN";
    private static readonly string windowsCulture = "WINDOWS";
    /// <summary>
    /// Keys are matched after invariant upper-casing, so a stored "esp" becomes "ESP" and yields
    /// "es-ES". Any code not listed here maps to null.
    /// </summary>
    static Dictionary<string, string> localeDictionary = new Dictionary<string, string>
    {
      { "BRA",  "pt-BR" },
      { "ENG",  "en" },
      { "ESP",  "es-ES" },
      { "FIN",  "fi" },
      { "FRE",  "fr" },
      { "GER",  "de" },
      { "ITA",  "it" },
      { "JAP",  "ja" },
      { "PLK",  "pl" },
      { "RUS",  "ru" },
      { "HAN",  "ko-KR" },
      { "CHS",  "zh-Hans" },
      { "SVE",  "sv" },
    };

    /// <summary>
    /// Constructor.
    /// </summary>
    private LanguageSelector()
    {
    }

    #region  Importer methods

    /// <summary>
    /// Defines the user interface culture by the environment.
    /// This method is to be called before any use of the ui culture-specific resources.
    /// </summary>
    public static void SetLanguageByContext()
    {
      // new CultureInfo throws for an unrecognized name, such as a mistyped UICulture setting. The
      // error is logged below and the culture stays unchanged.
      try
      {
        // do not localize environment variable names!
        string language = string.IsNullOrWhiteSpace(Environment.GetEnvironmentVariable("_BC_AMHook_")) ? GetSelectedLanguage() : null;
        // Null means the hook variable is set, the setting is WINDOWS, or no registry language was
        // found, so the thread's current culture is kept.
        if (language != null)
          Thread.CurrentThread.CurrentUICulture = new CultureInfo(language);
      }
      catch (Exception ex)
      {
        // cannot set the language by the environment
        logger.Error(AssetManagement_UI_Common.LanguageSelector_ErrorMessage_SetLanguageByContextFailed, ex);
      }
    }

    private static string GetSelectedLanguage()
    {
      string language;
      string settingsLanguage = ConfigurationManager.AppSettings["UICulture"];
      // Compared after ToUpperInvariant, so "meridian" also selects the registry lookup.
      if (string.IsNullOrEmpty(settingsLanguage) || settingsLanguage.ToUpperInvariant() == meridianCulture)
      {
        language = GetCurrentUserMeridianLanguage();
        // Falls back when the user key is absent, its code is empty, or the code is not in the
        // dictionary.
        if (string.IsNullOrEmpty(language))
        {
          language = GetLocalMachineMeridianLanguage();
        }
      }
      else
      {
        // Any other value, such as "de-DE", is used directly without going through
        // localeDictionary.
        language = settingsLanguage.ToUpperInvariant() != windowsCulture ? settingsLanguage : null;
      }
      return language;
    }

    private static string GetLocalMachineMeridianLanguage()
    {
      try
      {
        RegistryKey key = Registry.LocalMachine.OpenSubKey(@"Software\Teldavio");
        if (key == null)
        {
          logger.Error(AssetManagement_UI_Common.LanguageSelector_WarningMessage_ProgramIsNotInstalled);
          return null;
        }

        // The direct cast throws if the value is not a string; the catch below turns that into
        // null.
        string activeProduct = (string)key.GetValue(@"Active Product");

        if (activeProduct == null)
        {
          logger.Error(AssetManagement_UI_Common.LanguageSelector_WarningMessage_ProgramIsNotInstalled);
          return null;
        }

        RegistryKey subKey = key.OpenSubKey(activeProduct + @"\CurrentVersion");
        if (subKey == null)
        {
          logger.Error(AssetManagement_UI_Common.LanguageSelector_WarningMessage_ProgramInstallationIsCorrupted);
          return null;
        }

        string language = (string)subKey.GetValue("Language");

        if (string.IsNullOrEmpty(language))
        {
          logger.Error(AssetManagement_UI_Common.LanguageSelector_WarningMessage_LanguageIsNotSelected);
          return null;
        }

        string culture;
        if (localeDictionary.TryGetValue(language.ToUpper(CultureInfo.InvariantCulture), out culture))
          return culture;

        // TryGetValue leaves culture null on a miss, so an unmapped code returns null without
        // logging.
        return culture;
      }
      catch (Exception)
      {
      }
      // Reached only after an exception, which is discarded unlogged.
      return null;
    }

    private static string GetCurrentUserMeridianLanguage()
    {
      try
      {
        RegistryKey subKey = Registry.CurrentUser.OpenSubKey(@"Software\Teldavio\AutoManager Meridian\CurrentVersion");
        if (subKey != null)
        {
          // The as-cast gives null for a non-string value instead of throwing, unlike the
          // local-machine reader.
          string language = subKey.GetValue("Language") as string;
          string culture;
          if (
            !string.IsNullOrEmpty(language) &&
            localeDictionary.TryGetValue(language.ToUpper(CultureInfo.InvariantCulture), out culture)
          )
          {
            return culture;
          }
        }
      }
      catch (Exception)
      {
      }
      return null;
    }


    #endregion
  }
}
