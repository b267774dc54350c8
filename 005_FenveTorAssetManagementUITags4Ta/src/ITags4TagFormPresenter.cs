/*
 * Declares the page presenter contract: handlers for when the page is shown and when its data is
 * released, the reference direction column, and a factory that builds the link-manager presenter
 * for a given owner window.
 */
namespace FenveTor.AssetManagement.UI.Tags4Tag
{
    using System;
    using System.Data;
    using System.Windows.Forms;

    using FenveTor.AssetManagement.UICommon;
    using FenveTor.InnoCielo.Meridian.Design;

    /// <summary>
    /// Тэги - ссылки на объекты
    /// </summary>
    internal interface ITags4TagFormPresenter : IDocumentSetPresenter
    {
        void OnPageDataRelease(object sender, EventArgs eventArgs);

        void OnPageShown(object sender, PageShowEventArgs eventArgs);

        DataColumn ReferenceDirectionColumn { get; }

        ILinkManagerPresenter GetManageLinksFormPresenter(IWin32Window ownerWin);
    }
}
