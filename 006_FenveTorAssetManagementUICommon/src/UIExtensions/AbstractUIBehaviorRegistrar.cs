/*
 * Registers, unregisters and reports a UI extension in a vault section's metastore, with
 * subclasses supplying the extension's name and CLSID. Registration looks the extension up by name
 * and, only when it is absent, creates a standard behavior entry, stamps it with the subclass
 * CLSID and passes it to RegisterExtension, which is reached through reflection on the
 * `_IAMRegisterExtension` interface of `BCExtensionSink`. It then reloads the entry to add the
 * menu-items flag. Unregistration opens a repository over the section host and deletes the first
 * UI extension reference whose name matches, after clearing its document type associations. Each
 * method releases the section and the COM objects it obtains in nested finally blocks.
 */
using System;
using System.Collections.Generic;
using System.Reflection;

using FenveTor.InnoCielo.Interop.AMEdm;
using FenveTor.InnoCielo.Interop.AMOm;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Extensions;
using FenveTor.InnoCielo.Meridian.Server;

using FenveTor.AssetManagement.Common;

namespace FenveTor.AssetManagement.UICommon.UIExtensions
{
    /// <summary>
    /// Abstract UI behavior registrar
    /// </summary>
    public abstract class AbstractUIBehaviorRegistrar : BCExtensionSink, IAMRegisterBehavior2, IAMRegisterBehavior
    {
        /// <summary>
        /// ExtensionName
        /// </summary>
        protected abstract string ExtensionName { get; }

        /// <summary>
        /// ExtensionClsid
        /// </summary>
        protected abstract string ExtensionClsid { get; }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="extension">Extension</param>
        public AbstractUIBehaviorRegistrar(IBCExtension extension) : base(extension) { }
                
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
            // A null section throws before any try block; from here on, the outer finally releases
            // the section even when a later step throws.
            if (section == null)
                throw new ArgumentNullException("section");

            try
            {
                // The cast to DAMSection throws InvalidCastException for any other section
                // implementation, and the outer finally still releases the section.
                IAMMetaStore2 metaStore = Utils.QueryInterface<IAMMetaStore2>(((DAMSection)section).MetaStore);
                try
                {
                    AMComRef comRef = null;

                    try
                    {
                        // The local copy means the abstract getter is read once, so the lookup,
                        // creation and later reload all use the same name.
                        string ExtensionName = this.ExtensionName;

                        try
                        {
                            // Lookup errors are swallowed, so a failure and "not found" both leave
                            // comRef null and lead on to creation.
                            comRef = metaStore.GetUIExtensionWithName(ExtensionName);
                        }
                        catch
                        {
                        }

                        // An existing entry makes registration a no-op, so calling this twice does
                        // not create a second entry.
                        if (comRef == null)
                        {
                            try
                            {
                                // If StandardBehavior throws or returns null, the method ends
                                // without registering anything and reports no error.
                                comRef = metaStore.StandardBehavior(ExtensionName);
                            }
                            catch
                            {
                            }

                            if (comRef != null)
                            {
                                // The CLSID comes from the subclass, so each derived registrar
                                // stamps its own COM class into the new entry.
                                comRef.CLSID = ExtensionClsid;

                                // The method is found by name on `BCExtensionSink`'s interface and
                                // invoked with this registrar as target; a null from GetInterface
                                // or GetMethod gives NullReferenceException, and errors inside it
                                // arrive wrapped in TargetInvocationException.
                                typeof(BCExtensionSink)
                                    .GetInterface("_IAMRegisterExtension")
                                    .GetMethod("RegisterExtension", new Type[] { typeof(AMSection), typeof(AMComRef) })
                                    .Invoke(this, new object[] { section, comRef });

                                // Both are nulled once handed to RegisterExtension, so the finally
                                // blocks below receive null instead of these objects and do not
                                // release them a second time.
                                section = null;
                                comRef = null;

                                AMComRef newComRef = null;
                                try
                                {
                                    // The entry is fetched again by name to get the stored copy; a
                                    // null result makes the Flags access throw, and that exception
                                    // is not caught here.
                                    newComRef = metaStore.GetUIExtensionWithName(ExtensionName);
                                    // The bitwise OR keeps the flags already set and only adds
                                    // `BCOMREF_WITH_MENUITEMS`.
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
                        // Objects are released from the inside out: the reference, then the
                        // metastore, then the section.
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
                // Both start as null so the finally can run safely if the cast or the constructor
                // call throws.
                BCRepository repository = null;
                object sectionHost = null;
                try
                {
                    sectionHost = ((DAMSection)section).SectionHost;
                    // A non-public instance constructor taking `(IAMDocumentRepository,
                    // IComTracer, bool)` is looked up and given the section host, a new ComTracer
                    // and false; if no such constructor exists, GetConstructor returns null and
                    // the Invoke call throws NullReferenceException.
                    repository = (BCRepository)typeof(BCRepository).GetConstructor(BindingFlags.NonPublic | BindingFlags.Instance, null, new Type[] { typeof(IAMDocumentRepository), typeof(IComTracer), typeof(bool) }, null)
                        .Invoke(new object[] { sectionHost, new ComTracer(), false });

                    // The collection is disposed when the loop ends, including after the early
                    // break.
                    using (BCCollection<BCComRef> comRefs = repository.Environment.UIExtensionRefs)
                    {
                        foreach (BCComRef comRef in comRefs)
                        {
                            try
                            {
                                // The comparison is ordinal and case-insensitive, so a stored name
                                // "MyExt" matches an ExtensionName of "myext".
                                if (String.Compare(comRef.Name, ExtensionName, StringComparison.OrdinalIgnoreCase) == 0)
                                {
                                    // Document type associations are removed before the reference
                                    // is deleted from the collection.
                                    UIExtensionsHelper.RemoveDocTypeAssociations(comRef);
                                    comRefs.Remove(comRef.ID);
                                    // Only the first matching reference is removed; the loop stops
                                    // there.
                                    break;
                                }
                            }
                            finally
                            {
                                // Each enumerated reference is released, matching or not, and the
                                // matched one is released after its removal.
                                Utils.DisposeOrRelease(comRef, null);
                            }
                        }
                    }
                }
                finally
                {
                    // The repository and the section host are released together once the
                    // collection is done.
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

            // The status starts as NotRegistered, so a failed lookup reports the extension as
            // absent.
            RegistrationStatus status = RegistrationStatus.NotRegistered;

            try
            {
                IAMMetaStore2 metaStore = Utils.QueryInterface<IAMMetaStore2>(((DAMSection)section).MetaStore);
                try
                {
                    AMComRef comRef = null;

                    try
                    {
                        string ExtensionName = this.ExtensionName;

                        try
                        {
                            // Lookup errors are swallowed and end up reported as NotRegistered
                            // rather than thrown.
                            comRef = metaStore.GetUIExtensionWithName(ExtensionName);
                        }
                        catch
                        {
                        }

                        // This check only ever produces two values: PluginRegistered when an entry
                        // exists, otherwise NotRegistered.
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

            // The enum is cast to int because the interface member returns an integer status.
            return (int)status;
        }
    }
}
