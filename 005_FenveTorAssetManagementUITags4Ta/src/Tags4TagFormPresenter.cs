/*
 * Presents the tag documents referenced by the current document on an extension page, taking the
 * repository and current document from the parent's extension host each time they are read.
 * Reinitialize resolves the tag document type, reference type and navigation view from the
 * environment settings, throwing if any is missing, and rebuilds the data table holder.
 * OnPageShown reloads only when the host or the document name has changed. OnPageDataRelease drops
 * the rows and the resolved types until the next reload.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.UICommon;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Server;
using log4net;
using Utilities = FenveTor.AssetManagement.Models.Utilities;

namespace FenveTor.AssetManagement.UI.Tags4Tag
{
	internal class Tags4TagFormPresenter : AbstractReferencedDocumentListPresenter, ITags4TagFormPresenter
	{
		private static readonly ILog logger = LogManager.GetLogger(typeof(Tags4TagFormPresenter));

		private readonly Tags4TagPresenter parent;

		private BCDocumentType tagDocumentType;
		private BCDocRefType docRefType;
		private BCCollection<BCPropertyDef> navigationViewPropertyDefs;
		private readonly List<BCDocumentType> includedDocumentTypes = new List<BCDocumentType>();
		private PresenterDataTableHolder dataTableHolder;

		private string currentDocumentName;
		private Object host;

		/// <summary>
		/// The base presenter is created with bidirectional set to true, and Reinitialize runs at
		/// once so the types and table holder are ready before the first page show.
		/// </summary>
		public Tags4TagFormPresenter(Tags4TagPresenter parent) :
			base(parent.EnvironmentSettings, bidirectional: true)
		{
			if (parent == null)
			{
				throw new ArgumentNullException("parent");
			}

			this.parent = parent;

			Reinitialize();
		}

		protected override void Dispose(bool disposing)
		{
			if (!Disposed)
			{
				if (disposing)
				{
					if (dataTableHolder != null)
					{
						((IDisposable)dataTableHolder).Dispose();
					}
				}
			}
			base.Dispose(disposing);
		}

		protected override BCRepository Repository
		{
			get { return parent.Extension.ExtensionHost.Repository; }
		}

		protected override BCDocument CurrentDocument
		{
			get { return (BCDocument) parent.Extension.ExtensionHost.CurrentObject; }
		}

		protected override BCDocumentType TagDocumentType
		{
			get { return tagDocumentType; }
		}

		protected override BCDocRefType DocRefType
		{
			get { return docRefType; }
		}

		protected override BCCollection<BCPropertyDef> NavigationViewPropertyDefs
		{
			get { return navigationViewPropertyDefs; }
		}

		protected override IEnumerable<BCDocumentType> IncludedDocumentTypes
		{
			get { return includedDocumentTypes; }
		}

		protected override PresenterDataTableHolder DataTableHolder
		{
			get { return dataTableHolder; }
		}

		void ITags4TagFormPresenter.OnPageShown(object sender, PageShowEventArgs eventArgs)
		{
			// The name is compared ordinally, so "Pump.dwg" and "pump.dwg" count as different
			// documents and cause a reload.
			if ((host != ((BCExtensionPageControl) sender).ExtensionHost) ||
				!((BCFSObject) CurrentDocument).Name.Equals(currentDocumentName, StringComparison.Ordinal))
			{
				Reinitialize();
				((IDocumentSetPresenter) this).RefreshData();

				// The name and host are stored only after the refresh, because Reinitialize clears
				// currentDocumentName through ReleaseData. If Reinitialize throws, the name stays
				// null and the next page show tries again.
				currentDocumentName = ((BCFSObject) CurrentDocument).Name;
				host = ((BCExtensionPageControl) sender).ExtensionHost;
			}
		}

		void ITags4TagFormPresenter.OnPageDataRelease(object sender, EventArgs eventArgs)
		{
			ReleaseData();
		}

		DataColumn ITags4TagFormPresenter.ReferenceDirectionColumn
		{
			get { return base.ReferenceDirectionColumn; }
		}

		ILinkManagerPresenter ITags4TagFormPresenter.GetManageLinksFormPresenter(IWin32Window ownerWin)
		{
			// Each call creates a new link manager presenter over the shared host repository and
			// the current document.
			return new LinkManagerPresenter(Repository, parent.EnvironmentSettings, CurrentDocument, ownerWin);
		}

		public void Reinitialize()
		{
			// Clears earlier state first, so a repeated call does not add the tag document type to
			// the list twice.
			ReleaseData();

			tagDocumentType = Utilities.GetTagDocumentType(parent.EnvironmentSettings, Repository.Environment);
			if (tagDocumentType == null)
			{
				throw new AssetManagementException(
					AssetManagement.UI.Tags4Tag.AssetManagement_UI_Tags4Tag.Tags4TagFormPresenter_ErrorMessage_ObjectDocumentTypeIsNotDefined);
			}
			docRefType = Utilities.GetTagReferenceType(parent.EnvironmentSettings, Repository.Environment);
			if (docRefType == null)
			{
				throw new AssetManagementException(AssetManagement.UI.Tags4Tag.AssetManagement_UI_Tags4Tag.Tags4TagFormPresenter_ErrorMessage_ReferenceTypeIsNotDefined);
			}
			navigationViewPropertyDefs = Utilities.GetNavigationViewPropertyDefs(parent.EnvironmentSettings, tagNavigationView: true, environment: Repository.Environment);
			if (navigationViewPropertyDefs == null)
			{
				throw new AssetManagementException(
					AssetManagement.UI.Tags4Tag.AssetManagement_UI_Tags4Tag.Tags4TagFormPresenter_ErrorMessage_NavigationViewIsNotDefined);
			}
			// After each reinitialize, the included types list holds only the tag document type.
			includedDocumentTypes.Add(tagDocumentType);

			dataTableHolder = new PresenterDataTableHolder(dataTable, NavigationViewPropertyDefs);
			dataTableHolder.UnhideColumns(new[] {Common.Names.Propeties.DisplayName.name});
		}

		private void ReleaseData()
		{
			// All rows are removed and the change is committed, so the table holds no rows and no
			// pending changes before it is filled again.
			dataTable.Rows.Clear();
			dataTable.AcceptChanges();

			if (dataTableHolder != null)
			{
				((IDisposable)dataTableHolder).Dispose();
				// Set to null so that Dispose and later calls do not dispose the same holder
				// twice.
				dataTableHolder = null;
			}

			tagDocumentType = null;
			docRefType = null;
			includedDocumentTypes.Clear();
			currentDocumentName = null;
		}
	}
}
