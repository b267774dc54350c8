/*
 * Declares a presenter contract, on top of ILegacyPresenter, that reports through read-only flags
 * which tag features are available. It also builds an AutoCAD tag synchronizer presenter owned by
 * a given window.
 */
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.UICommon;
using System.Windows.Forms;

namespace FenveTor.AssetManagement.UI.Tags
{
    public interface ILegacyTagsPresenter : ILegacyPresenter
    {
        IAutoCadTagSynchronizerPresenter CreateAutoCadTagSynchronizerPresenter(bool FromText, IWin32Window ownerWin);

        bool IsAutoCadTagSynchronizationSupported
        {
            get;
        }

        bool IsTextTagsSupported
        {
            get;
        }

        bool AreTag2TagReferencesSupported
        {
            get;
        }

        bool IsMaximoLinkAllowed
        {
            get;
        }
    }
}
