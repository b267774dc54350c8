/*
 * Base class for the registration composers. Its designer setup gives the extension a display name
 * and hooks the register and unregister events. Each handler creates every type in the subclass's
 * ExtensionTypes list and tells it to register or unregister its behavior in the event's
 * environment. Subclasses supply only the list, and they may replace DisplayName in their own
 * constructor because this constructor runs first.
 */
namespace FenveTor.Publisher.MeridianUI
{
    #region using directives

    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Runtime.InteropServices;


    using FenveTor.InnoCielo.Meridian.Design;

    #endregion using directives

    #region BehaviorRegisterComposer

    [ComVisible(false)]
    public abstract class BehaviorRegisterComposer : BCExtension
    {
        #region Abstract protected properties
        protected abstract List<Type> ExtensionTypes { get; }
        #endregion Abstract protected properties

        #region Construction

        public BehaviorRegisterComposer()
        {
            InitializeComponent();
        }

        #endregion Construction

        #region Event handlers
        /// <summary>
        /// TypeID is set before any behavior registers. Each listed type must derive from
        /// MeridianExtension and have a public parameterless constructor; otherwise the cast or
        /// Activator.CreateInstance throws and the remaining types are not registered.
        /// </summary>
        private void BehaviorRegisterComposer_ExtensionRegister(
            object sender,
            ExtensionRegisterEventArgs e)
        {
            e.ExtensionRef.TypeID = "AMMetaStore";
            foreach (var type in ExtensionTypes)
            {
                var instance = (MeridianExtension) Activator.CreateInstance(type);
                instance.RegisterBehavior(e.Environment);
            }
        }

        /// <summary>
        /// Uses fresh instances rather than the ones made during registration; this works because
        /// UnRegisterBehavior looks references up only by the type's name.
        /// </summary>
        private void BehaviorRegisterComposer_ExtensionUnregister(
            object sender,
            ExtensionRegisterEventArgs e)
        {
            foreach (var type in ExtensionTypes)
            {
                var instance = (MeridianExtension)Activator.CreateInstance(type);
                instance.UnRegisterBehavior(e.Environment);
            }
        }

        #endregion Event handlers

        #region Protected methods

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion Protected methods

        #region Components designer generated code

        private IContainer components;

        /// <summary>
        /// Runs from the base constructor, so the DisplayName set here is only a default that
        /// subclass constructors can overwrite.
        /// </summary>
        private void InitializeComponent()
        {
            DisplayName = "BCPublisher.MeridianUI.Register";

            this.ExtensionRegister +=
                this.BehaviorRegisterComposer_ExtensionRegister;
            this.ExtensionUnregister +=
                this.BehaviorRegisterComposer_ExtensionUnregister;
        }
        #endregion Components designer generated code
    }

    #endregion BehaviorRegisterComposer
}
