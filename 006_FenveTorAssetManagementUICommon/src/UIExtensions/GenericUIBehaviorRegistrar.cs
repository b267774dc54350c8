/*
 * Registers, unregisters and reports a UI extension for a given sink type, using the same
 * metastore and repository steps as the abstract registrar. The difference is that it wraps an
 * existing sink instance instead of deriving from it. The extension name is the simple name of
 * ExtensionSinkType, and the CLSID is that type's GUID. RegisterExtension is invoked on the
 * wrapped sink rather than on the registrar. The section and the COM objects obtained are released
 * in nested finally blocks.
 */
using System;
using FenveTor.InnoCielo.Interop.AMEdm;
using FenveTor.InnoCielo.Interop.AMOm;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Extensions;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.AssetManagement.UICommon.UIExtensions
{
    /// <summary>
    /// The type parameter is constrained to `BCExtensionSink`, so the reflective call on its
    /// `_IAMRegisterExtension` interface targets a sink that inherits that interface.
    /// </summary>
    public class GenericUIBehaviorRegistrar<ExtensionSinkType> : IAMRegisterBehavior2, IAMRegisterBehavior where ExtensionSinkType : BCExtensionSink
    {
        /// <summary>
        /// ExtensionSink
        /// </summary>
        public ExtensionSinkType ExtensionSink { get; private set; }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="extensionSink">ExtensionSink type</param>
        public GenericUIBehaviorRegistrar(ExtensionSinkType extensionSink)
        {
            // A null sink is rejected here because every registration later invokes
            // RegisterExtension on it.
            if (extensionSink == null)
                throw new ArgumentNullException("extensionSink");

            // The sink is assigned once; the private setter keeps it fixed for the registrar's
            // lifetime.
            ExtensionSink = extensionSink;
        }

        /// <summary>
        /// Register system behaviors
        /// </summary>
        /// <param name="section">Section</param>
        void IAMRegisterBehavior.RegisterSystemBehaviors(AMSection section)
        {
            ((IAMRegisterBehavior2)this).RegisterSystemBehaviors(section);
        }

        /// <summary>
        /// Register system behaviors
        /// </summary>
        /// <param name="section">Section</param>
        void IAMRegisterBehavior2.RegisterSystemBehaviors(AMSection section)
        {
            // A null section throws before any try block; after this, the outer finally releases
            // it on every path.
            if (section == null)
                throw new ArgumentNullException("section");

            try
            {
                // The cast to DAMSection throws for other section implementations, and the finally
                // below still releases the section.
                IAMMetaStore2 metaStore = Utils.QueryInterface<IAMMetaStore2>(((DAMSection)section).MetaStore);
                try
                {
                    AMComRef comRef = null;

                    try
                    {
                        // Type.Name has no namespace: for a sink class `MySink` the name is
                        // "MySink", and for a generic sink it includes the backtick arity, such as
                        // "Sink`1".
                        string ExtensionName = typeof(ExtensionSinkType).Name;

                        try
                        {
                            // Lookup errors are swallowed, so a failure is treated the same as
                            // "not registered" and leads to creation.
                            comRef = metaStore.GetUIExtensionWithName(ExtensionName);
                        }
                        catch
                        {
                        }

                        // An existing entry makes registration a no-op.
                        if (comRef == null)
                        {
                            try
                            {
                                // If StandardBehavior fails or returns null, nothing is registered
                                // and no error is raised.
                                comRef = metaStore.StandardBehavior(ExtensionName);
                            }
                            catch
                            {
                            }

                            if (comRef != null)
                            {
                                // The GUID of the sink type is written in braced form, as produced
                                // by Guid.ToString("B").
                                comRef.CLSID = typeof(ExtensionSinkType).GUID.ToString("B");

                                // The interface is searched on ExtensionSinkType but invoked on
                                // the wrapped ExtensionSink instance; a missing interface or
                                // method causes NullReferenceException, and errors inside it
                                // arrive as TargetInvocationException.
                                typeof(ExtensionSinkType)
                                    .GetInterface("_IAMRegisterExtension")
                                    .GetMethod("RegisterExtension", new Type[] { typeof(AMSection), typeof(AMComRef) })
                                    .Invoke(this.ExtensionSink, new object[] { section, comRef });

                                // Both are nulled once passed to RegisterExtension, so the finally
                                // blocks below do not release them again.
                                section = null;
                                comRef = null;

                                AMComRef newComRef = null;
                                try
                                {
                                    // The stored entry is reloaded by name; a null result makes
                                    // the next line throw, and that exception is not caught here.
                                    newComRef = metaStore.GetUIExtensionWithName(ExtensionName);
                                    // The OR keeps the existing flags and adds the menu-items
                                    // flag.
                                    newComRef.Flags = newComRef.Flags | COMREF_FLAGS.BCOMREF_WITH_MENUITEMS;
                                }
                                finally
                                {
                                    Utils.DisposeOrRelease(null, newComRef);
                                }
                            }
                        }
                    }
                    finally
                    {
                        // Release runs from the inside out: the reference, then the metastore,
                        // then the section.
                        Utils.DisposeOrRelease(null, comRef);
                    }
                }
                finally
                {
                    Utils.DisposeOrRelease(null, metaStore);
                }
            }
            finally
            {
                Utils.DisposeOrRelease(null, section);
            }
        }

        /// <summary>
        /// Unregister system behaviors
        /// </summary>
        /// <param name="section">Section</param>
        void IAMRegisterBehavior2.UnregisterSystemBehaviors(AMSection section)
        {
            if (section == null)
                throw new ArgumentNullException("section");

            try
            {
                // Both start as null so the finally works even if the cast or the reflective
                // construction fails.
                BCRepository repository = null;
                object sectionHost = null;
                try
                {
                    sectionHost = ((DAMSection)section).SectionHost;
                    // `BCRepository` is built through a non-public `(IAMDocumentRepository,
                    // IComTracer, bool)` constructor over the section host; if that constructor is
                    // missing, GetConstructor returns null and the call throws.
                    repository = (BCRepository)typeof(BCRepository).GetConstructor(System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance, null, new Type[] { typeof(IAMDocumentRepository), typeof(IComTracer), typeof(bool) }, null)
                        .Invoke(new object[] { sectionHost, new ComTracer(), false });

                    // The collection is disposed after the loop, including when the break exits
                    // early.
                    using (BCCollection<BCComRef> comRefs = repository.Environment.UIExtensionRefs)
                    {
                        foreach (BCComRef comRef in comRefs)
                        {
                            try
                            {
                                // Names are compared ordinally and case-insensitively against the
                                // sink type's simple name.
                                if (String.Compare(comRef.Name, typeof(ExtensionSinkType).Name, StringComparison.OrdinalIgnoreCase) == 0)
                                {
                                    // Document type associations are cleared before the reference
                                    // itself is removed.
                                    UIExtensionsHelper.RemoveDocTypeAssociations(comRef);

                                    // Only the first reference with a matching name is removed,
                                    // because the loop breaks here.
                                    comRefs.Remove(comRef.ID);
                                    break;
                                }
                            }
                            finally
                            {
                                // Every enumerated reference is released, including the one just
                                // removed.
                                Utils.DisposeOrRelease(comRef, null);
                            }
                        }
                    }
                }
                finally
                {
                    // The repository and section host are released together.
                    Utils.DisposeOrRelease(repository, sectionHost);
                }
            }
            finally
            {
                Utils.DisposeOrRelease(null, section);
            }
        }

        /// <summary>
        /// Registration status system behaviors
        /// </summary>
        /// <param name="section">Section</param>
        /// <returns>Registration status</returns>
        int IAMRegisterBehavior2.get_RegistrationStatusSystemBehaviors(AMSection section)
        {
            if (section == null)
                throw new ArgumentNullException("section");

            // The status defaults to NotRegistered for the case where the lookup fails.
            RegistrationStatus status = RegistrationStatus.NotRegistered;

            try
            {
                IAMMetaStore2 metaStore = Utils.QueryInterface<IAMMetaStore2>(((DAMSection)section).MetaStore);
                try
                {
                    AMComRef comRef = null;

                    try
                    {
                        // The lookup name is the same simple type name used at registration, so
                        // both sides agree.
                        string ExtensionName = typeof(ExtensionSinkType).Name;

                        try
                        {
                            // Exceptions are swallowed and surface as NotRegistered.
                            comRef = metaStore.GetUIExtensionWithName(ExtensionName);
                        }
                        catch
                        {
                        }

                        // Only PluginRegistered or NotRegistered can come out of this check.
                        status = (comRef != null ? RegistrationStatus.PluginRegistered : RegistrationStatus.NotRegistered);
                    }
                    finally
                    {
                        Utils.DisposeOrRelease(null, comRef);
                    }
                }
                finally
                {
                    Utils.DisposeOrRelease(null, metaStore);
                }
            }
            finally
            {
                Utils.DisposeOrRelease(null, section);
            }

            // The enum is returned as the int the interface expects.
            return (int)status;
        }
    }
}
