/*
 * COM-registered sink for the package extensions DocPackagesExt and VaultPackagesExt, built the
 * same way as BehaviorRegister but with its own GUID, ProgId and display name. The shared base
 * composer handles the register and unregister events for every listed type.
 */
namespace FenveTor.Publisher.MeridianUI
{
	using System;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;
    using FenveTor.InnoCielo.Meridian.Extensions;

    [
        Guid("48B6D570-FA15-4091-AEE2-2679D77E5D5C"),
        ClassInterface(ClassInterfaceType.None),
        ProgId("BCPublisher.MeridianUI.RegisterPackages")
    ]
    [ComVisible(true)]
	public class PackagesBehaviorRegister : BCExtensionBehaviorSink
	{
        public PackagesBehaviorRegister()
			:base(new BehaviorRegisterComposer2())
		{
		}
    }

    #region BehaviorRegisterComposer

    [ComVisible(false)]
    public class BehaviorRegisterComposer2 : BehaviorRegisterComposer
    {
        #region Construction

        public BehaviorRegisterComposer2()
        {
            // Overwrites the DisplayName set by the base InitializeComponent, which has already
            // run by this point.
            DisplayName = "BCPublisher.MeridianUI.RegisterPackages";
        }

        #endregion Construction

        #region Protected properties

        /// <summary>
        /// The base handlers cast each of these types to MeridianExtension after creating it.
        /// </summary>
        protected override System.Collections.Generic.List<Type> ExtensionTypes
        {
            get
            {
                return new List<Type>
                {
                    typeof(DocPackagesExt),
                    typeof(VaultPackagesExt)
                };
            }
        }

        #endregion Protected properties
    }

    #endregion BehaviorRegisterComposer
}
