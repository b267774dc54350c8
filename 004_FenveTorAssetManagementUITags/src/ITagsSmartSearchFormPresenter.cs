/*
 * Declares a presenter contract for a tag search form: three settable criteria strings, a
 * fragmenting result presenter and a list of indication property values.
 */
using FenveTor.AssetManagement.UICommon;
using System.Collections.Generic;

namespace FenveTor.AssetManagement.UI.Tags
{
    public interface ITagsSmartSearchFormPresenter
    {
        IFragmentingDocumentSetPresenter SearchResultPresenter { get; }
        List<string> GetObjectIndicationPropertyValues();

        string tagId4Search { get; set; }
        string description4Search { get; set; }
        string tagType4Search { get; set; }
    }
}
