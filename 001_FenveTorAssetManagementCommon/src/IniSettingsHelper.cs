/*
 * Reads asset-management switches from the AMMCUSTOM section of AmApp.INI, obtained through
 * BCFileInVault, and caches most of them in static fields for the process. _iIniSettingsFlags
 * records which values are loaded, so each switch is read from the file once per vault.
 * CheckRepository clears every cache when the repository path changes. Calls with a null
 * repository, and the parameterless overloads, return only what is cached, which is false before a
 * load. The additional-filtering switch falls back to a per-user registry value from
 * RegistryHelper when the INI gives no value for it.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.AssetManagement.Common
{
    public static class IniSettingsHelper
    {
        /// <summary>
        /// Null means not yet determined; IsWelvarelApwf(repository) sets it and
        /// ResetIsWelvarelApwf clears it.
        /// </summary>
        private static bool? _welvarelMode;		// UseWelvarelApwf
        private static bool _ForceEnableFiltering;
        private static bool _UseAdditionalFiltering;
        /// <summary>
        /// True when the INI gave a non-empty value for the additional-filtering key;
        /// UserCanModifyAdditionalFiltering answers the opposite.
        /// </summary>
        private static bool _AdditionalFilteringInIni;
        /// <summary>
        /// Path of the repository the cached values belong to, compared without case by
        /// CheckRepository.
        /// </summary>
        private static string szVaultPath;
        /// <summary>
        /// Bit flags for values already read: 1 is ForceEnableFiltering, 2 is the
        /// additional-filtering switch and 4 is TagsInProjects.
        /// </summary>
        private static int _iIniSettingsFlags;

        // Managed replacement of kernel32's GetPrivateProfileString, which Mono lacks: the value of key in
        // [section] of the file (names without case), else def; at most size - 1 characters; returns the length copied.
        private static int GetPrivateProfileString(string section, string key, string def, StringBuilder retVal, int size, string filePath)
        {
            string value = def, current = null;
            if (System.IO.File.Exists(filePath))
            {
                foreach (var raw in System.IO.File.ReadAllLines(filePath))
                {
                    var line = raw.Trim();
                    int eq = line.IndexOf('=');
                    // A bracketed line starts a new section, so later keys are matched only
                    // against the section named last.
                    if (line.StartsWith("[") && line.EndsWith("]"))
                        current = line.Substring(1, line.Length - 2).Trim();
                    else if (eq > 0 && string.Equals(current, section, StringComparison.OrdinalIgnoreCase) && string.Equals(line.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase))
                    {
                        value = line.Substring(eq + 1).Trim();
                        break;
                    }
                }
            }
            // Example: with size 512, a 600-character value is cut to its first 511 characters. A
            // missing file or key yields def.
            if (value.Length > size - 1)
                value = value.Substring(0, size - 1);
            retVal.Clear().Append(value);
            return value.Length;
        }

        private static string ReadIniValue(string filePath, string Section, string Key)
        {
            StringBuilder s = new StringBuilder(512);
            GetPrivateProfileString(Section, Key, "", s, 512, filePath);
            return s.ToString();
        }

        private static string ReadIniValueEx(string filePath, string Section, string Key, ref bool Exist)
        {
            StringBuilder s = new StringBuilder(512);
            int r = GetPrivateProfileString(Section, Key, "", s, 512, filePath);
            // Exist becomes true only for a non-empty value, so a line such as "key=" counts as
            // absent.
            Exist = r > 0;
            return s.ToString();
        }

        public static bool GetDisableRetiredObjects(BCRepository repository)
        {
            using (var amApp = new BCFileInVault(repository))
            {
                var appIni = "AmApp.INI";
                // The value is read from the file at the path ReadFromVault returns; only "Y" or
                // "1", in any case, means true. This value is not cached.
                var strVal = ReadIniValue(amApp.ReadFromVault(appIni), "AMMCUSTOM", "DisableRetiredObjects").Trim().ToUpper();
                return strVal == "Y" || strVal == "1";
            }
        }

        private static bool GetApwfValue(BCRepository repository)
        {
            // Once bit 4 is set, the answer comes from _welvarelMode, which IsWelvarelApwf stores
            // right after the first read.
            if ((_iIniSettingsFlags & 4) == 0)
            {
                using (var amApp = new BCFileInVault(repository))
                {
                    var appIni = "AmApp.INI";
                    var strVal = ReadIniValue(amApp.ReadFromVault(appIni), "AMMCUSTOM", "TagsInProjects").Trim().ToUpper();
                    // Marks the value as read; the caller stores the result in _welvarelMode.
                    _iIniSettingsFlags |= 4;
                    return strVal == "Y" || strVal == "1";
                }
            }
            else
                return _welvarelMode ?? false;
        }

        /// <summary>
        /// Check if the vault is different from the last used.
        /// </summary>
        /// <param name="repository"></param>
        private static void CheckRepository(BCRepository repository)
        {
            if (repository is not null)
            {
                var szRepPath = repository.Path();
                // On the first call or a path change, every cached value is dropped so the new
                // vault's INI is read.
                if (string.IsNullOrEmpty(szVaultPath) || string.Compare(szRepPath, szVaultPath, StringComparison.OrdinalIgnoreCase) != 0)
                {
                    ResetIsWelvarelApwf();                // Reset old values (2nd+ time running AMM used)
                    szVaultPath = szRepPath;
                }
            }
        }

        private static bool GetForceEnableFiltering(BCRepository repository, bool fCheck)
        {
            if (repository is not null)
            {
                if (fCheck)
                    CheckRepository(repository);

                if ((_iIniSettingsFlags & 1) == 0)
                {
                    using (var amApp = new BCFileInVault(repository))
                    {
                        var appIni = "AmApp.INI";
                        var strVal = ReadIniValue(amApp.ReadFromVault(appIni), "AMMCUSTOM", "ForceEnableFiltering").Trim().ToUpper();
                        _ForceEnableFiltering = strVal == "Y" || strVal == "1";
                        _iIniSettingsFlags |= 1;
                    }
                }
            }
            return _ForceEnableFiltering;
        }

        public static bool UserCanModifyAdditionalFiltering()
        {
            return !_AdditionalFilteringInIni;
        }

        public static bool GetUseAdditionalFiltering(BCRepository repository, bool fCheck)
        {
            if (repository is not null)
            {
                if (fCheck)
                    CheckRepository(repository);

                if ((_iIniSettingsFlags & 2) == 0)
                {
                    using (var amApp = new BCFileInVault(repository))
                    {
                        var appIni = "AmApp.INI";
                        var strVal = ReadIniValueEx(amApp.ReadFromVault(appIni), "AMMCUSTOM", "AssetManagementUseAdditionalFiltering", ref _AdditionalFilteringInIni).Trim().ToUpper();
                        // When the INI has no value, the per-user registry setting decides
                        // instead.
                        if (!_AdditionalFilteringInIni)
                            _UseAdditionalFiltering = RegistryHelper.GetUseAdditionalFilteringValue();
                        else
                            _UseAdditionalFiltering = strVal == "Y" || strVal == "1";
                        _iIniSettingsFlags |= 2;
                    }
                }
            }
            return _UseAdditionalFiltering;
        }

        public static void GetIniSettings(BCRepository repository)
        {
            if (repository is not null)
            {
                // Checks the vault once here, then loads both switches without checking again.
                CheckRepository(repository);
                GetUseAdditionalFiltering(repository, false);
                GetForceEnableFiltering(repository, false);
            }
        }

        public static void ResetIsWelvarelApwf()
        {
            _welvarelMode = null;
            // Clearing every flag makes each getter reread the INI on its next call with a
            // repository.
            _iIniSettingsFlags = 0;
            szVaultPath = null;
        }

        public static bool IsWelvarelApwf(BCRepository repository)
        {
            if (!_welvarelMode.HasValue)
            {
                if (repository is not null)
                {
                    CheckRepository(repository);
                }

                // Computed once until reset; when true, the force-filtering switch is loaded as
                // well.
                var v = GetApwfValue(repository);
                _welvarelMode = v;
                if (v)
                    _ForceEnableFiltering = GetForceEnableFiltering(repository, false);
            }
            return _welvarelMode ?? false;
        }

        public static bool IsForceEnableFiltering()
        {
            return _ForceEnableFiltering;
        }

        /// <summary>
        /// The cached mode, for callers without a repository; false until IsWelvarelApwf(repository) has read it.
        /// </summary>
        public static bool IsWelvarelApwf()
        {
            return _welvarelMode ?? false;
        }

        /// <summary>
        /// The cached additional-filtering switch, as the repository overload answers once it has read it.
        /// </summary>
        public static bool GetUseAdditionalFiltering()
        {
            return GetUseAdditionalFiltering(null, false);
        }

    }
}
