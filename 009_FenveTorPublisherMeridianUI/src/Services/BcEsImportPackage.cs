/*
 * Lets COM callers read the import packages for a Meridian ID: BcEsImportPackageService builds a
 * ServiceHelper in Init, fetches the packages from the import package service and wraps each one
 * in a BcEsImportPackage. The wrapper keeps the helper and the ImportPackage contract and exposes
 * its fields read-only; only CreatedBy calls back to the service, to turn the creator's user ID
 * into a name. Init must run before GetImportPackagesForMeridianID.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using FenveTor.EnterpriseService.Client;
using FenveTor.EnterpriseService.Client.Services;
using FenveTor.EnterpriseService.Contracts.DataContracts;
using FenveTor.EnterpriseService.Contracts.DataContracts.Packages;

namespace FenveTor.Publisher.MeridianUI.Services
{
    /// <summary>
    /// This contains the COM APIs that will be used to integrate ES with Meridian
    /// </summary>
    [ComVisible(true)]
    [Guid("3384A4D8-E246-4EF7-8260-2729E9FA5CB3")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("BCPublisher.ImportPackageService")]
    public class BcEsImportPackageService : MeridianAPI._IBcEsImportPackageService
    {
        /// <summary>
        /// Null until Init; the same helper is handed to every wrapper so CreatedBy can look up
        /// users later.
        /// </summary>
        ServiceHelper _services = null;

        void MeridianAPI._IBcEsImportPackageService.Init(string serverUrl, string userName, string password)
        {
            // Create the services for the web client
            _services = new ServiceHelper(serverUrl, userName, password);
        }

        object MeridianAPI._IBcEsImportPackageService.GetImportPackagesForMeridianID(string meridianID)
        {
            // get the Import Packages for this meridian id
            var packages = _services.ImportPackageService.GetImportPackagesForMeridianID(meridianID);

            List<object> vbArray = new List<object>();
            // A null entry becomes a null element, so the result has one slot per returned
            // package.
            foreach (var ip in packages)
            {
                vbArray.Add(BceImportPackageToBcEsImportPackage(ip));
            }
            return vbArray.ToArray();
        }

        private MeridianAPI._IBcEsImportPackage BceImportPackageToBcEsImportPackage(ImportPackage ip)
        {
            // Null input gives a null COM reference instead of a wrapper.
            if (ip == null) return null;

            return new BcEsImportPackage(_services, ip);
        }
    }

    /// <summary>
    /// This contains the COM APIs that will be used to read import packages
    /// </summary>
    [ComVisible(true)]
    [Guid("3CD5D007-454D-48E2-9A78-BC616143225F")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("BCPublisher.ImportPackage")]
    public class BcEsImportPackage : MeridianAPI._IBcEsImportPackage
    {
        ServiceHelper _services = null;
        // ImportPackage contracts
        ImportPackage _ip;

        /// <summary>
        /// Keeps the contract passed in; no member here reloads it, so values are those returned
        /// when the list was fetched.
        /// </summary>
        internal BcEsImportPackage(ServiceHelper sh, ImportPackage ip)
        {
            _services = sh;
            _ip = ip;
        }


        public int ID
        {
            get
            {
                return _ip.ID;
            }
        }

        public string Name
        {
            get
            {
                return _ip.Name;
            }
        }

        public string Description
        {
            get
            {
                return _ip.Description;
            }
        }

        public string CreatedBy
        {
            get
            {
                // get the name;
                return _services.UserManagementService.GetUserByID(_ip.CreatedByUserID).Name;
            }
        }

        public MeridianAPI._BcEsImportPackageState Status
        {
            get
            {
                return _ip.Status;
            }
        }

        public string StatusMessage
        {
            get
            {
                return _ip.StatusMessage;
            }
        }

        public string ExecutionID
        {
            get
            {
                return _ip.ExecutionID;
            }
        }

        public DateTime ReceivedDate
        {
            get
            {
                return _ip.ReceivedDate;
            }
        }

        public string InputFilePath
        {
            get
            {
                return _ip.InputFilePath;
            }
        }

        public DateTime LastScannedDate
        {
            get
            {
                // A package that was never scanned has no value, which comes back as
                // DateTime.MinValue rather than null.
                return _ip.LastScannedDate.GetValueOrDefault();
            }
        }

        public int ProfileID
        {
            get
            {
                return _ip.ProfileID;
            }
        }

        public string ContentFolderOrFile
        {
            get
            {
                return _ip.ContentFolderOrFile;
            }
        }

        public bool UIUnattendedYN
        {
            get
            {
                return _ip.UIUnattendedYN;
            }
        }

        public bool AutoImportYN
        {
            get
            {
                return _ip.AutoImportYN;
            }
        }
    }
}
