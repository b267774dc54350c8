/*
 * Presenter lifecycle: Initialize with an IBCExtensionHost, then Release.
 */
using FenveTor.InnoCielo.Meridian.Extensions;

namespace FenveTor.AssetManagement.UI.Settings.Common
{
    public interface IPresenter
    {
        void Initialize(IBCExtensionHost host);

        void Release();
    }
}
