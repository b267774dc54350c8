/*
 * Presenter for environment settings that exposes the form-side presenter.
 */
namespace FenveTor.AssetManagement.UI.Settings.Environment
{
    public interface IEnvironmentPresenter : Common.IPresenter
    {
        IEnvironmentFormPresenter FormPresenter { get; }
    }
}
