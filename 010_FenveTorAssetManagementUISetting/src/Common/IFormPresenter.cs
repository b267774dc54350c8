/*
 * Generic contract between a settings form and its presenter for one set type. The form passes
 * itself as originator to Initialize, Validate, Apply and Release. The presenter raises
 * SetUpdating with a set, and IForm.UpdateSet lets it push a set into the form.
 */
namespace FenveTor.AssetManagement.UI.Settings.Common
{
    public delegate void SetUpdatingEventHandler<SetT>(SetT set) where SetT : class;

    public interface IFormPresenter<SetT> where SetT : class
    {
        SetT Set { get; }

        string[] SetLoadingMessages { get; }

        void Initialize(IForm<SetT> originator);

        void Release(IForm<SetT> originator);

        bool Validate(IForm<SetT> originator, out string[] errorMessages);

        void Apply(IForm<SetT> originator, bool forcedRewrite);

        event SetUpdatingEventHandler<SetT> SetUpdating;
    }

    public interface IForm<SetT>
    {
        void UpdateSet(SetT set);
    }
}
