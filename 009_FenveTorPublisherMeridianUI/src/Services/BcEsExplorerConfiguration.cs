/*
 * Gives COM callers a configuration facade over the enterprise service: Init builds a
 * ServiceHelper from URL and credentials, and every other method forwards to its explorer
 * configuration, general configuration or Meridian 360 service. Lists coming back from those
 * services are turned into object arrays so COM clients receive variant arrays, with explorer
 * specifications copied into BcEsExplorerSpecification objects and toggles flattened into small
 * arrays. Init must be called first, as the helper stays null until then.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using FenveTor.EnterpriseService.Client;
using FenveTor.EnterpriseService.Contracts.DataContracts;

namespace FenveTor.Publisher.MeridianUI.Services
{
    /// <summary>
    /// This contains the COM APIs that will be used to integrate ES with Meridian
    /// </summary>
    [ComVisible(true)]
    [Guid("36FC6098-456C-4D84-8181-90A2EF3602E3")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("BCPublisher.ExplorerConfiguration")]
    public class BcEsExplorerConfiguration : MeridianAPI._IBcEsExplorerConfiguration
    {

        /// <summary>
        /// Shared by every method; stays null until Init, so earlier calls throw
        /// NullReferenceException.
        /// </summary>
        ServiceHelper _services = null;

        void MeridianAPI._IBcEsExplorerConfiguration.Init(string serverUrl, string userName, string password)
        {
            // Create the services for the web client
            _services = new ServiceHelper(serverUrl, userName, password);
        }
        object MeridianAPI._IBcEsExplorerConfiguration.GetRepositoryCollection()
        {
            // Copies only ID, Active and Name of each specification into a COM-visible object;
            // other fields are not carried over.
            List<ExplorerSpecification> C = _services.ExplorerConfigurationService.GetRepositoryCollection();
            List<Object> VBarray = new List<object>();
            foreach (ExplorerSpecification c in C)
            {
                BcEsExplorerSpecification Ies = new BcEsExplorerSpecification
                {
                    ID = c.ID,
                    Active = c.Active,
                    Name = c.Name
                };
                VBarray.Add(Ies);
            }
            // An empty service list yields an empty array, not null.
            return VBarray.ToArray();
        }

        string MeridianAPI._IBcEsExplorerConfiguration.GetEnterpriseServiceWebRootURL(bool config)
        {
            // The flag is passed through unchanged; BcEsCollection.PackageURL calls the same
            // service with false.
            return _services.ConfigurationService.GetEnterpriseServiceWebRootURL(config);
        }

        string MeridianAPI._IBcEsExplorerConfiguration.GetM360TenancyName()
        {
            return _services.Meridian360Service.GetM360TenancyName();
        }

        object MeridianAPI._IBcEsExplorerConfiguration.GetM360Projects(int projectType)
        {
            // Meridian 360 lists are returned as object arrays of whatever element type the
            // service gives, without conversion.
            return _services.Meridian360Service.GetM360Projects(projectType).ToArray();
        }

        object MeridianAPI._IBcEsExplorerConfiguration.GetM360ProjectUsers(string projectNumber)
        {
            return _services.Meridian360Service.GetM360ProjectUsers(projectNumber).ToArray();
        }
        object MeridianAPI._IBcEsExplorerConfiguration.GetM360ProjectMembers(string projectNumber)
        {
            return _services.Meridian360Service.GetM360ProjectMembers(projectNumber).ToArray();
        }

        string MeridianAPI._IBcEsExplorerConfiguration.GetM360ProjectURL(string projectNumber)
        {
            return _services.Meridian360Service.GetM360ProjectURL(projectNumber);
        }

        string MeridianAPI._IBcEsExplorerConfiguration.GetProjectDocumentURL(string tenantSubDomain, string projectNumber, string documentNumberorGlobalID)
        {
            return _services.Meridian360Service.GetProjectDocumentURL(tenantSubDomain, projectNumber, documentNumberorGlobalID);
        }

        bool MeridianAPI._IBcEsExplorerConfiguration.GetUserSettingForLicense()
        {
            return _services.Meridian360Service.GetUserSettingForLicense();
        }


        string MeridianAPI._IBcEsExplorerConfiguration.GetM360NativeViewerURL(string derivativeURN)
        {
            return _services.Meridian360Service.GetM360NativeViewerURL(derivativeURN);
        }

        object MeridianAPI._IBcEsExplorerConfiguration.GetM360Users()
        {
            return _services.Meridian360Service.GetM360Users().ToArray();
        }


        object MeridianAPI._IBcEsExplorerConfiguration.GetM360ProjectTypes()
        {
            return _services.Meridian360Service.GetM360ProjectTypes().ToArray();
        }

        string MeridianAPI._IBcEsExplorerConfiguration.CreateM360Project(string projectTypeId, string projectTypeName, string projectNumber, string projectName, string createdBy)
        {
            return _services.Meridian360Service.CreateM360Project(projectTypeId, projectTypeName, projectNumber, projectName, createdBy);
        }

        void MeridianAPI._IBcEsExplorerConfiguration.LinkM360Project(string projectNumber, string projectName)
        {
            // Link and Unlink pass the project number and name straight through and return nothing
            // to the caller.
            _services.Meridian360Service.LinkM360Project(projectNumber, projectName);
        }


        void MeridianAPI._IBcEsExplorerConfiguration.UnlinkM360Project(string projectNumber, string projectName)
        {
            _services.Meridian360Service.UnlinkM360Project(projectNumber, projectName);
        }
        object MeridianAPI._IBcEsExplorerConfiguration.GetLookupTables()
        {
            return _services.ConfigurationService.GetLookupTables().ToArray();
        }

        // return name, description, and value to match old vb number based array
        object MeridianAPI._IBcEsExplorerConfiguration.GetToggles(string toggleName)
        {
            // A null or empty name sends null instead of a list; a given name is wrapped in a
            // single-element list.
            var toggles = _services.ConfigurationService.GetToggles(!string.IsNullOrEmpty(toggleName) ? new List<string>() { toggleName } : null);

            // Returns null, not an empty array, when nothing comes back, so COM callers must test
            // for Nothing.
            if (toggles == null || toggles.Count == 0)
                return null;

            object[] vbArray = new object[toggles.Count];

            // Example: a toggle named "A" with description "D" and Enable true becomes the element
            // {"A", "D", true}.
            for (int i = 0; i < toggles.Count; i++)
            {
                object[] t = new object[] { toggles[i].Name, toggles[i].Description, toggles[i].Enable };
                vbArray[i] = t.ToArray();

            }
            return vbArray.ToArray();

        }
        object MeridianAPI._IBcEsExplorerConfiguration.GetWebAccessServers()
        {
            return _services.ConfigurationService.GetWebAccessServers().ToArray();
        }
    }

    /// <summary>
    /// Data holder for the three specification fields copied in GetRepositoryCollection.
    /// </summary>
    [ComVisible(true)]
    [Guid("19B9AAF0-E321-303C-B76F-D729C89841CB")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("BCPublisher.ExplorerSpecification")]
    public class BcEsExplorerSpecification : MeridianAPI._IBcEsExplorerSpecification
    {
        public int ID
        {
            get;
            set;
        }
        public bool Active
        {
            get;
            set;
        }
        public string Name
        {
            get;
            set;
        }
    }

}
