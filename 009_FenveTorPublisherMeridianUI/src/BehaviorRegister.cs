/*
 * COM-registered sink that registers PublishDocumentExtension and SettingsExtension. It hands the
 * base sink a composer whose only job is to list those two types. The shared
 * BehaviorRegisterComposer handlers then create each listed type and register or unregister its
 * behavior.
 */
namespace FenveTor.Publisher.MeridianUI
{
    #region using directives

    using System;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;

    using FenveTor.InnoCielo.Meridian.Design;
    using FenveTor.InnoCielo.Meridian.Extensions;

    #endregion using directives

    [
        Guid("4DDF9BAD-B456-4F73-BEB7-21800EBC58CC"),
        ClassInterface(ClassInterfaceType.None),
        ProgId("BCPublisher.MeridianUI.Register")
    ]
    [ComVisible(true)]
    public class BehaviorRegister : BCExtensionBehaviorSink
    {
        public BehaviorRegister()
            : base(new BehaviorRegisterComposer1())
        {
        }
	}

    #region BehaviorRegisterComposer

    [ComVisible(false)]
    public class BehaviorRegisterComposer1 : BehaviorRegisterComposer
    {
        #region Protected properties

        /// <summary>
        /// A new list is built on every read; the register and unregister handlers both walk it in
        /// this order.
        /// </summary>
        protected override List<Type> ExtensionTypes
        {
            get
            {
                return new List<Type>
                           {
                               typeof(PublishDocumentExtension),
                               typeof(SettingsExtension)
                           };
            }
        }

        #endregion Protected properties
    }

    #endregion BehaviorRegisterComposer
}
