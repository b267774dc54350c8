using System;
using System.Runtime.InteropServices;
using FenveTor.AssetManagement.UI.Settings;
using FenveTor.AssetManagement.UI.Tags;
using FenveTor.AssetManagement.UI.Tags4Tag;
using FenveTor.AssetManagement.UI.WhereUsed;
using Meridian = FenveTor.InnoCielo.Meridian;

namespace FenveTor.AssetManagement.UI
{
    using AMOm = FenveTor.InnoCielo.Interop.AMOm;

    /// <summary>
    /// COM entry point that handles the five sub-components as one unit. It registers, unregisters
    /// and reports them together, always in array order.
    /// </summary>
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("CF0BDE50-4864-469C-B56E-BCD1BFABF3E1")]
    public class AMMRegister : AMOm.IAMRegisterBehavior2, AMOm.IAMRegisterBehavior
    {
        #region Fields

        // These are the system behavior components which should be registered/unregistered as one
        // system behavior component.
        private readonly AMOm.IAMRegisterBehavior2[] components = new AMOm.IAMRegisterBehavior2[]
        {
            new GeneralSettingsUIExtension(),
            new TagsUIExtension(),
            new TagsSmartSearchUIExtension(),
            new Tags4TagUIExtension(),
            new WhereUsedUIExtension(),
        };

        #endregion

        #region IAMRegisterBehavior Members

        /// <summary>
        /// Registers all the sub-components as one system behavior component.
        /// </summary>
        /// <exception cref="ArgumentNullException">section is null.</exception>
        void AMOm.IAMRegisterBehavior.RegisterSystemBehaviors(AMOm.AMSection section)
        {
            ((AMOm.IAMRegisterBehavior2)this).RegisterSystemBehaviors(section);
        }

        #endregion

        #region IAMRegisterBehavior2 Members

        /// <summary>
        /// Registers all the sub-components as one system behavior component.
        /// </summary>
        // ReSharper disable once InconsistentNaming
        void AMOm.IAMRegisterBehavior2.RegisterSystemBehaviors(AMOm.AMSection section)
        {
            // Checked before any RCW reference is taken, so a null section leaves the reference
            // counts untouched.
            if (section == null)
            {
                throw new ArgumentNullException(nameof(section));
            }

            try
            {
                foreach (var component in components)
                {
                    // Gives the sub-component its own RCW reference to the section. If the call
                    // throws, that reference is released here before rethrowing, so the counts
                    // stay balanced.
                    AddRcwReference(section);
                    try
                    {
                        component.RegisterSystemBehaviors(section);
                    }
                    catch
                    {
                        // ReSharper disable once RedundantArgumentDefaultValue
                        Meridian.Utils.DisposeOrRelease(disposable: null, comObject: section);
                        // Stops at the first failure. Earlier sub-components stay registered and
                        // later ones are not attempted.
                        throw;
                    }
                }
            }
            finally
            {
                // Releases the section reference held by this method, on success and on failure
                // alike.
                Meridian.Utils.DisposeOrRelease(disposable: null, comObject: section);
            }
        }

        /// <summary>
        /// Unregisters all the sub-components as one system behavior component.
        /// </summary>
        // ReSharper disable once InconsistentNaming
        void AMOm.IAMRegisterBehavior2.UnregisterSystemBehaviors(AMOm.AMSection section)
        {
            if (section == null)
            {
                throw new ArgumentNullException(nameof(section));
            }

            try
            {
                foreach (var component in components)
                {
                    // Same reference handling as in registration.
                    AddRcwReference(section);
                    try
                    {
                        component.UnregisterSystemBehaviors(section);
                    }
                    catch
                    {
                        // ReSharper disable once RedundantArgumentDefaultValue
                        Meridian.Utils.DisposeOrRelease(disposable: null, comObject: section);
                        // Earlier sub-components stay unregistered and later ones keep their
                        // registration.
                        throw;
                    }
                }
            }
            finally
            {
                Meridian.Utils.DisposeOrRelease(disposable: null, comObject: section);
            }
        }

        /// <summary>
        /// Gets the registration status of the system behavior component.
        /// </summary>
        // ReSharper disable once InconsistentNaming
        int AMOm.IAMRegisterBehavior2.get_RegistrationStatusSystemBehaviors(AMOm.AMSection section)
        {
            if (section == null)
            {
                throw new ArgumentNullException(nameof(section));
            }

            var countRegisteredSubComponents = 0;
            var atLeastOneSubComponentIsDangling = false;

            // The section must be a DAMSection, or the cast below throws InvalidCastException. The
            // finally releases the section once, even if a sub-component throws or the loop ends
            // early.
            try
            {
                // Ensures that the RCW of the section remains in memory while we access its property (whereas it was not ensured by AMPM).
                using (Meridian.Utils.AutoDisposeOrRelease(((AMOm.DAMSection)section).MetaStore))
                {
                    foreach (var component in components)
                    {
                        AddRcwReference(section);
                        UICommon.UIExtensions.RegistrationStatus status;
                        try
                        {
                            // Gets the status of the sub-component, i.e. the registration status of the metadata.
                            status = (UICommon.UIExtensions.RegistrationStatus)component.get_RegistrationStatusSystemBehaviors(section);
                        }
                        catch
                        {
                            // ReSharper disable once RedundantArgumentDefaultValue
                            Meridian.Utils.DisposeOrRelease(disposable: null, comObject: section);
                            throw;
                        }

                        switch (status)
                        {
                            // Registered skips the dangling check below.
                            case UICommon.UIExtensions.RegistrationStatus.Registered:
                                countRegisteredSubComponents++;
                                continue;
                            case UICommon.UIExtensions.RegistrationStatus.Dangling:
                                atLeastOneSubComponentIsDangling = true;
                                break;
                            case UICommon.UIExtensions.RegistrationStatus.Unregistered:
                                break;
                            // An unknown value asserts in debug builds and otherwise counts as not
                            // registered.
                            default:
                                System.Diagnostics.Debug.Assert(false);
                                break;
                        }

                        // One dangling sub-component decides the result, so the rest are not
                        // queried and get no extra reference.
                        if (atLeastOneSubComponentIsDangling)
                        {
                            break;
                        }
                    }
                }
            }
            finally
            {
                // ReSharper disable once RedundantArgumentDefaultValue
                Meridian.Utils.DisposeOrRelease(disposable: null, comObject: section);
            }

            // The result is Dangling if any sub-component is dangling, Unregistered if none is
            // registered, and Registered only if all are. A partial set, such as 3 of 5, is
            // Dangling.
            return atLeastOneSubComponentIsDangling
                ? (int)UICommon.UIExtensions.RegistrationStatus.Dangling
                : countRegisteredSubComponents == 0
                    ? (int)UICommon.UIExtensions.RegistrationStatus.Unregistered
                    : countRegisteredSubComponents == components.Length
                        ? (int)UICommon.UIExtensions.RegistrationStatus.Registered
                        : (int)UICommon.UIExtensions.RegistrationStatus.Dangling;
        }

        /// <summary>
        /// Adds a reference to the RCW (Runtime Callable Wrapper) of the supplied object.
        /// </summary>
        /// <typeparam name="T">The type of the object.</typeparam>
        /// <param name="t">The object.</param>
        private static void AddRcwReference<T>(T t)
        {
            // This AddRefs the COM object. GetObjectForIUnknown then returns the existing RCW and
            // raises its count, and Release drops the AddRef, so only the RCW count grows by one.
            var pUnk = Marshal.GetIUnknownForObject(t);
            try
            {
                Marshal.GetObjectForIUnknown(pUnk);
            }
            finally
            {
                Marshal.Release(pUnk);
            }
        }

        #endregion
    }
}
