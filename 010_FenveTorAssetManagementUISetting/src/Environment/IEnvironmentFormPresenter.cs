/*
 * Declares what the environment settings form needs from its presenter for an EnvironmentSet. It
 * covers filling combo boxes, check boxes and a text box with values and an initial selection, and
 * it gives access to the IBCExtensionHost. The selections for search scope, reference direction
 * and the two check boxes are nullable bools, so null can be passed besides true and false.
 */
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.UI.Settings.Common;
using FenveTor.InnoCielo.Meridian.Extensions;
using System;
using System.Windows.Forms;

namespace FenveTor.AssetManagement.UI.Settings.Environment
{
    public interface IEnvironmentFormPresenter : IFormPresenter<EnvironmentSet>
    {
        void SetPropertySelector(ComboBox control, MeridianPropertyId selectedId, bool canBeEraised);

        void SetDocumentTypeSelector(ComboBox control, MeridianDocumentTypeId selectedId, bool canBeEraised);

        void SetReferenceTypeSelector(ComboBox control, MeridianReferenceTypeId selectedId, bool canBeEraised);

        void SetNavigationViewSelector(ComboBox control, MeridianNavigationViewDisplayId selectedId);

        void SetSearchScopeSelector(ComboBox control, bool? selectedId, bool canBeEraised);

        void SetReferenceDirectionSelector(ComboBox control, bool? selectedId, bool canBeEraised);

        void SetSelectableNewObjectsFolderSelector(CheckBox control, bool? selectedValue, bool canBeEraised);

        void SetTag2TagReferencesVisibilitySelector(CheckBox control, bool? selectedValue, bool canBeEraised);

        void SetTextBox(TextBox control, string selectedValue);

        IBCExtensionHost GetExtHost();
    }
}
