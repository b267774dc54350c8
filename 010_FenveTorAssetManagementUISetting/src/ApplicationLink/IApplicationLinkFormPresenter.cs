/*
 * Declares what an application-link settings form needs from its presenter, on top of the shared
 * IFormPresenter contract for an ApplicationLinkSet. It covers listing, selecting, creating and
 * removing named sets, and filling WinForms combo boxes, list boxes or list views with values and
 * an initial selection. Name checks return a bool and report problems through an out array of
 * error messages.
 */
using FenveTor.AssetManagement.Settings.ApplicationLink;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.UI.Settings.Common;
using System.Collections.Generic;
using System.Windows.Forms;

namespace FenveTor.AssetManagement.UI.Settings.ApplicationLink
{
    public interface IApplicationLinkFormPresenter : IFormPresenter<ApplicationLinkSet>
    {
        List<string> SetNames { get; }

        bool SelectSet(string name);

        bool CreateNewSet(string name, out string[] errorMessages);

        void RemoveCurrentSet();

        void SetSystemSelectors(ComboBox nameSelector, ComboBox versionSelector, AmSystemSettings selectedSystem);

        void SetPropertySelector(ComboBox control, MeridianPropertyId selectedId, bool canBeEraised);

        void SetDocumentTypeSelector(ComboBox control, MeridianDocumentTypeId selectedItem, bool canBeEraised);

        /// <summary>
        /// The ListBox and ListView overloads take the same list of selected reference types, so a
        /// form can use either control.
        /// </summary>
        void SetReferenceTypeSelector(ListBox control, IList<MeridianReferenceTypeDisplayId> selectedDisplayNames);

        void SetReferenceTypeSelector(ListView control, IList<MeridianReferenceTypeDisplayId> selectedDisplayNames);

        void SetMeridianUserSelector(ComboBox control, string selectedUser, bool canBeEraised);

        void SetApplicationObjectTypeSelector(ComboBox control, string selectedType, bool canBeEraised);

        /// <summary>
        /// Maps an application object type string to a filter argument string.
        /// </summary>
        string FilterArgumentByApplicationObjectType(string applicationObjectType);

        void SetFilterCriteriaSelector(ComboBox control, string selectedCriteria, bool canBeEraised);

        bool NewSetNameIsValid(string name, out string[] errorMessages);
    }
}
