/*
 * An abstract base for presenters that turn repository documents into read-only DataTables for
 * display. The constructor clones the repository, then loads environment settings and the
 * application link whose system name matches maximoName, falling back to empty sets when loading
 * yields nothing. GetNavigationViewPropertyDefs chooses the column definitions, either from a
 * stored navigation view that differs from the default or from the default stored property
 * collection, and CreateDataTable turns those definitions plus row data into a table. Subclasses
 * supply the three view identifiers; the class also opens a document's properties dialog and
 * passes tables to ExcelReporter.
 */
using System.Data;

using FenveTor.AssetManagement.Common;
using static FenveTor.AssetManagement.Common.Names;
using FenveTor.AssetManagement.Settings.ApplicationLink;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.Settings.Environment.Implementation;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Server;

using log4net;
using Resources = FenveTor.AssetManagement.Models;

using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace FenveTor.AssetManagement.Models
{
	/// <summary>
	/// This class provides the base of the presenter, which makes a result for an initial request.
	/// </summary>
	public abstract class PresenterBase
	{
		/// <summary>
		/// Compared case-insensitively against each application link's system name in
		/// LoadAMApplicationLinkSettings; the first link that matches is the one kept.
		/// </summary>
		protected static readonly string maximoName = "Maximo";

		private static readonly ILog logger = LogManager.GetLogger(typeof(PresenterBase));

		public static readonly string ObjectPathColumnName = "_ObjectPath";

		/// <summary>
		/// Any column whose property name is in this list is removed from the table CreateDataTable
		/// returns.
		/// </summary>
		public static readonly List<string> ServiceProperties = new List<string>()
		{
			Propeties.IsFolder.name, Propeties.IconIndex.name, Propeties.IsUnderRevision.name,
			Propeties.ContextPath.name, Propeties.StatusFlags.name,Propeties.IsHybrid.name,
			Propeties.ParentId.name, Propeties.DocTypeId.name, Propeties.DocLockId.name,
			Propeties.FolderTypeId.name
		};

		/// <summary>
		/// These columns are removed only when the repository's DisableWorkAreas is true.
		/// </summary>
		private static readonly HashSet<string> workAreaOnlyProperties = new HashSet<string>()
		{
			Propeties.WorkPackage.name, Propeties.WorkPackagePath.name,
			Propeties.SubmitReleaseContext.name
		};

		/// <summary>
		/// These four become the leading columns of every table CreateDataTable builds, in this
		/// order, so column ordinals 0 to 3 equal their list positions and the first value of each
		/// data row is the ObjectId.
		/// </summary>
		public static readonly List<Propeties.Names> AutoPropertyNames = new List<Propeties.Names>()
		{
			Propeties.ObjectId, Propeties.ClassID, Propeties.Name, Propeties.DisplayName
		};

		protected BCRepository repository;

		protected BCServiceProvider services;

		protected readonly EnvironmentSet environmentSettings;

		protected readonly ApplicationLinkSet amApplicationLinkSettings;

		/// <summary>
		/// When this is empty or equals DefaultNavigationViewDisplayName,
		/// GetNavigationViewPropertyDefs uses DefaultViewStoredPropertyCollectionName instead.
		/// </summary>
		protected abstract MeridianNavigationViewDisplayId StoredNavigationViewDisplayName
		{
			get;
		}

		protected abstract MeridianNavigationViewDisplayId DefaultNavigationViewDisplayName
		{
			get;
		}

		protected abstract MeridianStoredPropertyCollectionId DefaultViewStoredPropertyCollectionName
		{
			get;
		}

		/// <summary>
		/// Initializes a new instance of the PresenterBase class.
		/// </summary>
		public PresenterBase(BCRepository rep, BCServiceProvider svc)
		{
			if (rep == null)
			{
				throw new ArgumentNullException("repository");
			}

			if (svc == null)
			{
				throw new ArgumentNullException("services");
			}

			// The clone, not the caller's object, is what Repository returns and what both
			// settings loaders read from.
			this.repository = rep.Clone();
			this.services = svc;

			// A failed load returns null, so it is replaced with an empty set and the field is
			// never null afterwards.
			this.environmentSettings = LoadEnvironmentSettings(this.repository);
			if (this.environmentSettings == null)
			{
				this.environmentSettings = new EnvironmentSet();
			}

			this.amApplicationLinkSettings = LoadAMApplicationLinkSettings(this.repository);
			if (this.amApplicationLinkSettings == null)
			{
				this.amApplicationLinkSettings = new ApplicationLinkSet();
			}
		}

		private EnvironmentSet LoadEnvironmentSettings(BCRepository repository)
		{
			try
			{
				// An AssetManagementException from the loader is logged as a warning and turned
				// into null, which the constructor replaces.
				using (ISetLoader<EnvironmentSet> loader = new LegacyPropertyLoader(repository))
				{
					return loader.Load(false);
				}
			}
			catch (AssetManagement.Common.AssetManagementException ex)
			{
				logger.Warn(Resources.AssetManagement_Models.PresenterBase_WarningMsg_CannonLoadEvironmentSettings, ex);
				return null;
			}
		}

		private ApplicationLinkSet LoadAMApplicationLinkSettings(BCRepository repository)
		{
			ApplicationLinkSet retValue = null;

			try
			{
				// A SetLoaderException from Load is swallowed and treated as no links; an
				// AssetManagementException anywhere in this block is logged and leaves retValue
				// null.
				using (ISetLoader<List<ApplicationLinkSet>> loader = new FenveTor.AssetManagement.Settings.ApplicationLink.Implementation.LegacyPropertyLoader(repository))
				{
					List<ApplicationLinkSet> appLinkList = null;

					try
					{
						appLinkList = loader.Load(false);
					}
					catch (AssetManagement.Settings.Common.SetLoaderException)
					{
						appLinkList = null;
					}

					if (appLinkList != null)
					{
						foreach (ApplicationLinkSet appLink in appLinkList)
						{
							// Links with no system or an empty system name are skipped; the loop
							// stops at the first match, so later matching links are ignored.
							if (appLink.System != null && !string.IsNullOrEmpty(appLink.System.Name)
								&& appLink.System.Name.Equals(maximoName, StringComparison.OrdinalIgnoreCase))
							{
								retValue = appLink;
								break;
							}
						}
					}
				}
			}
			catch (AssetManagement.Common.AssetManagementException ex)
			{
				logger.Warn(Resources.AssetManagement_Models.PresenterBase_WarningMsg_CannonLoadApplicationLinkSettings, ex);
			}

			return retValue;
		}

		public BCRepository Repository
		{
			get { return this.repository; }
		}

		public BCServiceProvider Services
		{
			get { return this.services; }
		}

		public BCCollectionBase<BCPropertyDef> GetNavigationViewPropertyDefs()
		{
			BCEnvironment environ = this.Repository.Environment;

			// Check stored view settings
			if (!MeridianObjectId.IsNullOrEmpty(this.StoredNavigationViewDisplayName))
			{
				MeridianNavigationViewDisplayId displayName = this.StoredNavigationViewDisplayName;

				// A stored view equal to the default is not looked up here; control falls through
				// to the default stored property collection below.
				if (!displayName.Equals(this.DefaultNavigationViewDisplayName))
				{
					// Get the indicated as preferred navigation view (i.e. current view)
					using (BCCollection<BCNavigationView> navigationViewCollection = environ.NavigationViews)
					{
						// Normally "name" is same as "displayname",
						// because navigation view collection name is based on internal name.
						int navViewCollectionIndex = navigationViewCollection.IndexOf((string)displayName);

						// IndexOf returns a negative value when no view has that name, which
						// becomes an exception naming the missing view.
						if (navViewCollectionIndex < 0)
						{
							throw new AssetManagement.Common.AssetManagementException(
								string.Format(Resources.AssetManagement_Models.Assets_ErrorMsg_NavigationViewIsNotFound, displayName));
						}

						using (BCNavigationView view = navigationViewCollection[navViewCollectionIndex])
						{
							// Retrieves the property definitions concerned in a view from the portion of the navigation view
							using (BCStoredPropertyDefCollection propertyDefCollection = view.ColumnPropertyDefCollection)
							{
								// The view and its column collection are disposed on return; only
								// their PropertyDefs collection is handed back.
								return propertyDefCollection.PropertyDefs;
							}
						}
					}
				}
			}

			// Get a list of properties that are defined in the collection named 'NavigationView' 
			using (BCCollection<BCStoredPropertyDefCollection> storedColl = environ.StoredPropertyDefCollections)
			{
				// The identifier is cast to string because the collection is searched by name; a
				// negative index means the collection does not exist.
				int storedCollIndex = storedColl.IndexOf((string)this.DefaultViewStoredPropertyCollectionName);
				if (storedCollIndex < 0)
				{
					throw new AssetManagement.Common.AssetManagementException(Resources.AssetManagement_Models.Assets_ErrorMsg_StoredPropertyCollectionForDefaultNavigationViewIsNotFound);
				}

				using (BCStoredPropertyDefCollection propertyDefCollection = storedColl[storedCollIndex])
				{
					return propertyDefCollection.PropertyDefs;
				}
			}
		}

		/// <summary>
		/// Creates a data table from a BCReadOnlyCollection of documents.
		/// </summary>
		/// <param name="docCollection">A BCReadOnlyCollection of documents.</param>
		/// <returns>A data table created from the specified BCReadOnlyCollection.</returns>
		protected DataTable CreateDataTable(BCCollectionBase<BCPropertyDef> propertyDefs, BCReadOnlyCollection<BCDocument> docCollection, IEnumerable<object> dataArray, string currentDocumentId)
		{
			// Both sources null, or a document collection with no rows, yields a table with no
			// columns; when docCollection is non-null, dataArray is ignored.
			if (dataArray == null && docCollection == null)
			{
				return new DataTable();
			}

			if (docCollection != null && docCollection.RowCount == 0)
			{
				return new DataTable();
			}

			DataTable dataTable = new DataTable();

			string workingBy = this.Repository.WorkIsolationMode ?
				Propeties.ToDoPerson.name : Propeties.UnderRevisionBy.name;

			// The following list is the list of column ordinals to remove from the grid.
			List<int> removedColumnOrdinal = new List<int>(
							propertyDefs.ColumnCount + AutoPropertyNames.Count - 1);

			// System default properties for InnDoc
			List<string> autoPropertyNames = new List<string>(AutoPropertyNames.Count);
			foreach (Propeties.Names name in AutoPropertyNames)
			{
				autoPropertyNames.Add(name.name);

				DataColumn dataColumn = new DataColumn();
				dataColumn.ColumnName = name.displayName;
				dataColumn.DataType = typeof(string);
				dataColumn.ReadOnly = true;
				dataTable.Columns.Add(dataColumn);

				// except for the name/display name/objectid properties,
				// following system default properties are hidden.
				if (!name.name.Equals(Propeties.DisplayName.name, StringComparison.Ordinal)
					&& !name.name.Equals(Propeties.ObjectId.name, StringComparison.Ordinal))
				{
					removedColumnOrdinal.Add(dataColumn.Ordinal);
				}
			}

			// Create columns per property.
			foreach (BCPropertyDef propertyDef in propertyDefs)
			{
				DataColumn dataColumn = new DataColumn();

				// A display name already in use gets the property set and internal name appended,
				// for example a second "Title" becomes "Title(Set.Title)", because DataTable
				// column names must be unique.
				dataColumn.ColumnName = propertyDef.DisplayName;
				if (dataTable.Columns.Contains(dataColumn.ColumnName))
				{
					dataColumn.ColumnName += "(" + propertyDef.PropertySet.Name + "." + propertyDef.Name + ")";
				}

				dataColumn.ReadOnly = true;

				// Integer maps to short, Long to int and LongLong to long; any other kind is
				// stored as string.
				switch (propertyDef.Type)
				{
					case PropertyValueKind.bmPropValCurrency:
						dataColumn.DataType = typeof(decimal);
						break;
					case PropertyValueKind.bmPropValDate:
						dataColumn.DataType = typeof(DateTime);
						break;
					case PropertyValueKind.bmPropValDouble :
						dataColumn.DataType = typeof(double);
						break;
					case PropertyValueKind.bmPropValFloat:
						dataColumn.DataType = typeof(float);
						break;
					case PropertyValueKind.bmPropValInteger:
						dataColumn.DataType = typeof(short);
						break;
					case PropertyValueKind.bmPropValLong:
						dataColumn.DataType = typeof(int);
						break;
					case PropertyValueKind.bmPropValLongLong:
						dataColumn.DataType = typeof(long);
						break;
					case PropertyValueKind.bmPropValBool:
						dataColumn.DataType = typeof(bool);
						break;
					default:
						dataColumn.DataType = typeof(string);
						break;
				}
				dataTable.Columns.Add(dataColumn);


				// For Meridian's service properties/work area only properties,
				// visibilities of those columns are always false.
				if (ServiceProperties.Contains(propertyDef.Name) || // service properties
					propertyDef.Name.Equals(workingBy, StringComparison.Ordinal) || // under revision properties
					(this.Repository.DisableWorkAreas && workAreaOnlyProperties.Contains(propertyDef.Name))) // work area properties (not exist if DW is disable)
				{
					removedColumnOrdinal.Add(dataColumn.Ordinal);
				}

				// When a definition repeats an auto property, the new column is hidden and the
				// auto column is shown instead: for Name defined at ordinal 9, 9 is added and the
				// value 2 removed. For ObjectId or DisplayName the Remove call finds nothing to
				// remove.
				if (autoPropertyNames.Contains(propertyDef.Name, StringComparer.Ordinal))
				{
					removedColumnOrdinal.Add(dataColumn.Ordinal);
					removedColumnOrdinal.Remove(autoPropertyNames.IndexOf(propertyDef.Name));
				}
			}

			// Create rows per document
			IEnumerable<object> columnValues = null;

			if (docCollection != null)
			{
				// Each element is later cast to object[] and copied by position, so row values
				// must follow column order: the four auto properties, then the property
				// definitions.
				columnValues = docCollection.GetMultipleRowColumns(0, -1).OfType<object>();
			}
			else if (dataArray != null)
			{
				columnValues = dataArray;

				// Settings must be read before the Welvarel check below. The IsVirtual column goes
				// last, so each dataArray row carries its value after all property values.
				IniSettingsHelper.GetIniSettings(this.Repository);
	
				// The IsVirtual column exists only on the dataArray path and comes after every
				// property column.
				if (IniSettingsHelper.IsWelvarelApwf(this.Repository))
				{
					DataColumn dataColumn = new DataColumn();
					dataColumn.ColumnName = "IsVirtual";
					dataColumn.DataType = typeof(bool);
					dataColumn.ReadOnly = true;
					dataTable.Columns.Add(dataColumn);
				}
			}

			int rowNo = -1;
			foreach (object[] columnValue in columnValues)
			{
				rowNo++;

				// The row whose first value, the ObjectId, equals currentDocumentId is left out of
				// the table.
				if (currentDocumentId.Equals((string)columnValue[0], StringComparison.Ordinal))
				{
					continue; // It is the current document.
				}

				DataRow row = dataTable.NewRow();

				// Values are written by position, so a row may not carry more values than the
				// table has columns.
				for (int valueNo = 0; valueNo < columnValue.Length; valueNo++)
				{
					// Convert datetime from UTC to local time
					if (columnValue[valueNo] is DateTime )
					{
						// Date values are converted to local time with ToLocalTime before they are
						// stored.
						row[valueNo] = ((DateTime)(columnValue[valueNo])).ToLocalTime();
					}
					else
					{
						row[valueNo] = columnValue[valueNo];
					}
				}

				dataTable.Rows.Add(row);
			}

			// Columns are removed from the highest ordinal down so each RemoveAt leaves lower
			// ordinals valid; removing 1 and then 2 in ascending order would delete the original
			// column 3.
			removedColumnOrdinal.Sort();
			removedColumnOrdinal.Reverse();
			foreach (int ordinal in removedColumnOrdinal)
			{
				dataTable.Columns.RemoveAt(ordinal);
			}

			return dataTable;
		}

		/// <summary>
		/// Builds one read-only string column per name, in the given order, with no rows.
		/// </summary>
		private DataTable CreateEmptyDataTable(IEnumerable<string> properties)
		{
			DataTable dataTable = new DataTable();

			foreach (string name in properties)
			{
				DataColumn dataColumn = new DataColumn();
				dataColumn.ColumnName = name;
				dataColumn.DataType = typeof(string);
				dataColumn.ReadOnly = true;
				dataTable.Columns.Add(dataColumn);
			}

			return dataTable;
		}

		/// <summary>
		/// Shows 'properties dialog' of specified doc object.
		/// </summary>
		/// <param name="documentId">A target document id.</param>
		/// <param name="readonlyMode">For read only mode if value is true, otherwise for editable mode.</param>
		public void ShowDocumentPropertiesEditor(string documentId, bool readonlyMode, IWin32Window caller)
		{
			try
			{
				// The thrown exception is caught below, logged and rethrown like any other
				// failure.
				if (string.IsNullOrEmpty(documentId))
				{
					throw new ArgumentOutOfRangeException("documentId");
				}

				using (BCFSObject anObject = this.Repository.GetFSObject(documentId))
				{
					BCDocument document = anObject as BCDocument;
					// An id that resolves to a non-document object is reported as a document not
					// found in the repository.
					if (!(anObject is BCDocument))
					{
						throw new AssetManagement.Common.AssetManagementException(
							string.Format(Resources.AssetManagement_Models.PresenterBase_ErrorMsg_DocumentIsNotFoundInTheRepository, documentId));
					}

					using (BCPropertiesDialog dialog = new BCPropertiesDialog(document, this.Services))
					{
						// Read-only mode sets only the ReadOnly flag; editable mode combines the
						// access-control and edit-control approval flags.
						dialog.Options
							 = readonlyMode ? CommonDialogFlags.bmCDF_ReadOnly : CommonDialogFlags.bmCDF_MustBeApprovedByAccessControls | CommonDialogFlags.bmCDF_MustBeApprovedByEditControl;

						dialog.ShowDialog(caller);
					}
				}
			}
			catch (Exception ex)
			{
				// Every exception is logged and then rethrown with its original stack.
				logger.Error(Resources.AssetManagement_Models.PresenterBase_ErrorMsg_ObjectEditFailed, ex);
				throw;
			}
		}

		public void SendReportToExcel(DataTable dataTable, string titleText)
		{
			try
			{
				ExcelReporter.Send(dataTable, titleText);
			}
			catch (Exception ex)
			{
				logger.Error(Resources.AssetManagement_Models.PresenterBase_ErrorMsg_SendingReportToExcelFailed, ex);

				// AssetManagementExceptions pass through unchanged; any other exception is wrapped
				// in one, so callers only see that type.
				if (ex is AssetManagement.Common.AssetManagementException)
				{
					throw;
				}
				throw new AssetManagement.Common.AssetManagementException(Resources.AssetManagement_Models.PresenterBase_ErrorMsg_SendingReportToExcelFailed, ex);
			}
		}
	}
}
