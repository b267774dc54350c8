/*
 * Presenter for application-link settings that exposes the form-side presenter.
 */
namespace FenveTor.AssetManagement.UI.Settings.ApplicationLink
{
    public interface IApplicationLinkPresenter : Common.IPresenter
    {
        IApplicationLinkFormPresenter FormPresenter { get; }
    }
}
