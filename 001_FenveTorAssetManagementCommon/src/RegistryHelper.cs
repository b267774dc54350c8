/*
 * Opens keys under HKLM or HKCU Software\Teldavio to find the active product, a product's
 * CurrentVersion key and the per-user Settings key of the AutoManager Meridian client, and reads
 * or writes values there. The Open methods hand the RegistryKey to the caller, who must dispose
 * it, while GetActiveProductName and GetAmmClientUserSettingValue dispose the keys they open.
 * IsWelvarelApwf caches the IsAPWF setting for the process. SetUseAdditionalFilteringValue writes
 * only when IniSettingsHelper reports that the INI does not set the switch.
 */
using System;
using Microsoft.Win32;

namespace FenveTor.AssetManagement.Common
{
    /// <summary>
    /// Helpers for keys under Software\Teldavio; most open failures are swallowed and turn into a
    /// null result.
    /// </summary>
    public static class RegistryHelper
    {
        private const string TeldavioPath = @"Software\Teldavio";

        private const string ActiveProductKeyName = "Active Product";
        private const string CurrentVersionSubPath = @"\CurrentVersion";

        private const string AmmKeyName = "AutoManager Meridian";
        private const string AmmClientKeyName = "Client";
        private const string AmmClientUserSettingsSubPath = @"Settings";
		/// <summary>
		/// Null until IsWelvarelApwf runs; this cache is separate from the one in
		/// IniSettingsHelper.
		/// </summary>
		private static bool? _welvarelMode;
		private const string AssetManagementUseAdditionalFiltering = "AssetManagementUseAdditionalFiltering";
		
		public static RegistryKey OpenLocalMachineTeldavioKey()
        {
            return Registry.LocalMachine.OpenSubKey(TeldavioPath);
        }

        public static string GetActiveProductName()
        {
            try
            {
                RegistryKey teldavioKey = OpenLocalMachineTeldavioKey();
                if (teldavioKey is not null)
                {
                    using (teldavioKey)
                    {
                        return (string)teldavioKey.GetValue(ActiveProductKeyName);
                    }
                }
            }
            catch { }
            return null;
        }

        public static RegistryKey OpenProductKey(string productName, bool currentUser)
        {
            // The check sits outside the try, so an empty name throws instead of returning null.
            if (string.IsNullOrEmpty(productName))
            {
                throw new ArgumentOutOfRangeException(nameof(productName));
            }
            try
            {
                // Example: product "X" opens Software\Teldavio\X\CurrentVersion in the chosen
                // hive.
                return (currentUser ? Registry.CurrentUser : Registry.LocalMachine).OpenSubKey($"{TeldavioPath}\\{productName}{CurrentVersionSubPath}");
            }
            catch { }
            return null;
        }

        public static RegistryKey OpenProductComponentKey(string productName, string componentName, bool currentUser)
        {
            if (string.IsNullOrEmpty(productName))
            {
                throw new ArgumentOutOfRangeException(nameof(productName));
            }

            try
            {
                // Path is Software\Teldavio\product\CurrentVersion\component under the chosen hive.
                return (currentUser ?
                                Registry.CurrentUser : Registry.LocalMachine).
                                OpenSubKey($@"{TeldavioPath}\{productName}\CurrentVersion\{componentName}");
            }
            catch { }
            return null;
        }

        public static RegistryKey OpenProductComponentSubkey(string productName, string componentName, string SubkeyPath, bool currentUser, bool fWritable = false)
        {
            if (string.IsNullOrEmpty(productName))
            {
                throw new ArgumentOutOfRangeException(nameof(productName));
            }

            var keyComp = OpenProductComponentKey(productName, componentName, currentUser);
            try
            {
                if (keyComp is not null)
                    return keyComp.OpenSubKey(SubkeyPath, fWritable);
            }
            catch { }
            return null;
        }

        public static RegistryKey OpenActiveProductSubkey(string SubkeyName, bool currentUser)
        {
            var szProduct = GetActiveProductName();
            try
            {
                // Returns null when no active product name is registered.
                return string.IsNullOrEmpty(szProduct) ? (null) : OpenProductKey(szProduct, currentUser);
            }
            catch { }
            return null;
        }

        public static RegistryKey OpenAmmClientUserSettingsKey(bool fWritable = false)
        {
            // AMM settings are always perUser.
            return OpenProductComponentSubkey(AmmKeyName, AmmClientKeyName, AmmClientUserSettingsSubPath, true, fWritable);
        }

        public static bool IsWelvarelApwf()
        {
            if (!_welvarelMode.HasValue)
            {
                // Set to false before the lookup, so a missing value is cached as false and not
                // read again.
                _welvarelMode = false;
                var iAPWF = GetAmmClientUserSettingValue("IsAPWF");
                if (iAPWF is not null)
                {
                    // Any nonzero value means true; for example, 1 gives true and 0 gives false.
                    _welvarelMode = (int)iAPWF != 0;
                }
            }
            return _welvarelMode ?? false;
        }

		public static object GetAmmClientUserSettingValue(string name)
        {
            var keyComp = OpenAmmClientUserSettingsKey();
            try
            {
                if (keyComp is not null)
                {
                    using (keyComp)
                    {
                        return keyComp.GetValue(name);
                    }
                }
            }
            catch { }
            return null;
        }

		public static void SetAmmClientUserSettingValue(string name, object val)
        {
            var keyComp = OpenAmmClientUserSettingsKey(true);
            using (keyComp)
                keyComp.SetValue(name, val);
        }
		
		public static bool GetUseAdditionalFilteringValue()
        {
            var val = GetAmmClientUserSettingValue(AssetManagementUseAdditionalFiltering);

			// A missing value gives false; a stored 1 gives true.
			return val is not null && (int)val != 0;
		}

		public static void SetUseAdditionalFilteringValue(bool val)
        {
            // The user's choice is written as 1 or 0 only when the INI does not set the switch.
            if (IniSettingsHelper.UserCanModifyAdditionalFiltering())
                SetAmmClientUserSettingValue(AssetManagementUseAdditionalFiltering,
                    (val ? 1 : 0));
		}

	}
}
