using System;
using System.IO;
using System.Threading;

namespace LotusManager
{
    public class FileStorage
    {
        public string TempFolder { get; private set; }

        UserSettings Settings = new UserSettings();

        static int liveInstances;

        public FileStorage()
        {
            // Fixed name under the user's temp path, so every FileStorage instance shares one
            // folder.
            TempFolder = Path.Combine(Path.GetTempPath(), "LotusManagerUI");
            Interlocked.Increment(ref liveInstances);
        }

        /// <summary>
        /// Runs on the finalizer thread at garbage collection time and removes the shared folder
        /// once the last instance is collected, unless the Debug setting keeps it.
        /// </summary>
        ~FileStorage()
        {
            if (Interlocked.Decrement(ref liveInstances) == 0 && !Settings.Debug)
            {
                DeleteFolder(TempFolder);
            }
        }

        public bool CreateFolder(string folder)
        {
            if (string.IsNullOrEmpty(folder))
                return false;

            // Check if the folder exists, if not create it
            if (!Directory.Exists(folder))
            {
                try
                {
                    Directory.CreateDirectory(folder);
                }
                catch (Exception)
                {
                    // Just ignore here, because the folder might exist already
                    // or just failed to create with too many ...
                }
            }
            // Returns false only for an empty name; a failed creation still returns true.
            return true;
        }

        public void DeleteFolder(string folder)
        {
            if (!string.IsNullOrEmpty(folder) && Directory.Exists(folder))
            {
                try
                {
                    Directory.Delete(folder, true);
                }
                catch (Exception)
                {
                    // Just ignore here, because the folder might currently be in use
                    // or just failed to delete with too many ...
                }
            }
        }

        public string GetTempFolder(string pathInVault)
        {
            string str = TempFolder;
            if (!string.IsNullOrEmpty(pathInVault))
            {
                // Path.Combine drops the first part when the second is rooted, so one leading
                // backslash is removed: "\Projects\A" gives TempFolder\Projects\A.
                if (pathInVault[0] == '\\')
                {
                    pathInVault = pathInVault.Substring(1);
                }
                str = Path.Combine(TempFolder, pathInVault);
            }

            CreateFolder(str);
            return str;
        }
    }
}
