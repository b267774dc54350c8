/*
 * Shared base for the COM extensions that register themselves as metastore behaviors.
 * RegisterBehavior, called by the registration composers, uses the concrete class name as the key.
 * If the metastore has no UI extension with that name, it creates a standard behavior of that
 * name. It then fills the environment's UI extension reference with the class GUID and the Enabled
 * flag and calls OnRegisterExtension. UnRegisterBehavior undoes only the reference part.
 */
namespace FenveTor.Publisher.MeridianUI
{
    #region using directives

    using System.Collections.Generic;
    using System.Runtime.InteropServices;

    using FenveTor.InnoCielo.Interop.AMOm;
    using FenveTor.InnoCielo.Meridian;
    using FenveTor.InnoCielo.Meridian.Extensions;
    using FenveTor.InnoCielo.Meridian.Server;

    #endregion using directives

    public abstract class MeridianExtension : BCExtensionBehaviorSink
    {
        #region Construction

        protected MeridianExtension(IBCExtension extension)
            : base(extension)
        {
        }

        #endregion Construction

        #region Internal methods

        internal void RegisterBehavior(BCEnvironment environment)
        {
            var type = GetType();
            var name = type.Name;
            var metaStore = FenveTor.InnoCielo.Meridian.Utils.QueryInterface<IAMMetaStore2>(
                FenveTor.InnoCielo.Meridian.Utils.QueryInterface<IPersistAMMetaStore>(environment.UnderlyingObject).AMMetaStore);
            if (GetExtensionWithName(metaStore, name) == null)
            {
                metaStore.StandardBehavior(name);
            }
            var comRef = environment.UIExtensionRefs[name];
            // Format "B" wraps the GUID in braces; for PublishDocumentExtension this gives
            // "{a4b12135-623a-4bc0-b1f1-a61ee55fee91}".
            comRef.CLSID = type.GUID.ToString("B");
            // OR-ing the flag keeps any other flags already set on the reference.
            comRef.Flags |= ComRefFlags.Enabled;
            OnRegisterExtension(comRef);
        }

        internal void UnRegisterBehavior(BCEnvironment environment)
        {
            var name = GetType().Name;
            var extensionRefs = environment.UIExtensionRefs;
            BCComRef comRef;
            // A name with no reference is ignored; OnUnregisterExtension runs while the reference
            // is still in the collection.
            if (extensionRefs.TryGetValue(name, out comRef))
            {
                OnUnregisterExtension(comRef);
                extensionRefs.Remove(name);
            }
        }

        #endregion Internal methods

        #region Private methods

        /// <summary>
        /// Returns null when the lookup throws KeyNotFoundException, or a MeridianException whose
        /// inner COMException has HRESULT 0x8004105A. Any other MeridianException is rethrown,
        /// including one with no COMException inside.
        /// </summary>
        private static AMComRef GetExtensionWithName(IAMMetaStore metaStore, string name)
        {
            AMComRef extension = null;
            try
            {
                extension = metaStore.GetUIExtensionWithName(name);
            }
            catch (KeyNotFoundException)
            {
            }
            catch (MeridianException exception)
            {
                var comException = exception.InnerException as COMException;
                // unchecked is needed because the HRESULT literal is larger than int.MaxValue,
                // while ErrorCode is an int.
                if (comException == null || comException.ErrorCode != unchecked((int)0x8004105A))
                {
                    throw;
                }
            }
            return extension;
        }

        #endregion Private methods
    }
}
