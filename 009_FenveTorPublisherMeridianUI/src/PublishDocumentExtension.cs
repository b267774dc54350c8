/*
 * COM extension for publishing documents. BehaviorRegisterComposer1 creates it through this
 * parameterless constructor and calls RegisterBehavior. That registration uses the class name as
 * the behavior key and the Guid attribute as the CLSID, so renaming the class or changing its GUID
 * changes what gets registered.
 */
namespace FenveTor.Publisher.MeridianUI
{
    #region using directives

    using System;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    using FenveTor.EnterpriseService.Client;
    using FenveTor.EnterpriseService.Contracts;
    using FenveTor.Publisher.MeridianUI.Forms;
    using FenveTor.Publisher.MeridianUI.Properties;
    using FenveTor.InnoCielo.Interop.AMUI;
    using FenveTor.InnoCielo.Meridian;
    using FenveTor.InnoCielo.Meridian.Design;
    using FenveTor.InnoCielo.Meridian.Extensions;
    using FenveTor.InnoCielo.Meridian.Scripting;
    using FenveTor.InnoCielo.Meridian.Server;

    #endregion using directives

    [
        Guid("A4B12135-623A-4BC0-B1F1-A61EE55FEE91"),
        ClassInterface(ClassInterfaceType.None),
        ProgId("BCPublisher.MeridianUI.Document")
    ]
    [ComVisible(true)]
    public class PublishDocumentExtension : MeridianExtension
    {
        #region Construction

        public PublishDocumentExtension()
            : base(new PublishDocumentExtensionComposer())
        {
        }

        #endregion Construction
    }
}
