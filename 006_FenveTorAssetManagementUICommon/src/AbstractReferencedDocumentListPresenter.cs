/*
 * Builds a list of documents referenced to or from the current document. RefreshData clears the
 * table, runs an incoming and then an outgoing reference query, and appends each result through
 * DataTableHolder. Each row gets In or Out in a hidden RefDirection column. Unless the list is
 * bidirectional, rows on the side that contradicts the configured reference direction get a row
 * error. Subclasses supply the repository, current document, tag type, reference type, property
 * defs, document types and table holder; NewRowPostProcessor may drop rows and DelayedRowProcessor
 * fills them later via PopulateRow.
 */
using System;
using System.Collections.Generic;
using System.Data;
using InnoCielo = FenveTor.InnoCielo.Meridian;
using Server = FenveTor.InnoCielo.Meridian.Server;
using AssetManagement = FenveTor.AssetManagement;
using Common = FenveTor.AssetManagement.Common;
using Models = FenveTor.AssetManagement.Models;
using Settings = FenveTor.AssetManagement.Settings;
using System.Linq;
using log4net;
using FenveTor.InnoCielo.Meridian.Server;


namespace FenveTor.AssetManagement.UICommon
{
    public abstract class AbstractReferencedDocumentListPresenter : IAsyncDocumentSetPresenter, IDisposable
    {
        #region [ Internals ]
        #region [ Constants ]
        /// <summary>
        /// Values written to the RefDirection column for rows from the incoming and outgoing
        /// queries.
        /// </summary>
        public const string IncomingDirectionString = @"In";
        public const string OutgoingDirectionString = @"Out";
        public const string DataTableName = "RefrencedDocuments";
        public const string RefDirectionColumnName = "RefDirection";
        #endregion
        #endregion

        #region [ Private Fields ]

		private readonly Settings.Environment.EnvironmentSet environmentSettings;

		/// <summary>
		/// When true, no row is flagged with the wrong-direction error.
		/// </summary>
		protected readonly bool bidirectional;
		#endregion

		#region [ Constructors ]
		/// <summary>
		/// Constructor
		/// </summary>
		public AbstractReferencedDocumentListPresenter(Settings.Environment.EnvironmentSet environmentSettings, bool bidirectional)
		{
			if (environmentSettings ==null)
				throw new ArgumentNullException("environmentSettings");
			
			this.environmentSettings = environmentSettings;
			
			this.bidirectional = bidirectional;

			// The column is added to dataTable at construction and hidden through the same
			// extended property the holder uses.
			refDirectionColumn.Caption = AssetManagement_UI_Common.AbstractReferencedDocumentListPresenter_RefDirectionColumn_Caption;
			dataTable.Columns.Add(this.refDirectionColumn);
			this.refDirectionColumn.ExtendedProperties[PresenterDataTableHolder.HiddenAttributeName] = true;
		}

		private static readonly ILog logger = LogManager.GetLogger(typeof(AbstractReferencedDocumentListPresenter));

		~AbstractReferencedDocumentListPresenter()
		{
			Dispose(false);
		}
		#endregion

		#region [ Abstract ]

		protected abstract Server.BCRepository Repository { get; }
		protected abstract Server.BCDocument CurrentDocument { get; }
		protected abstract Server.BCDocumentType TagDocumentType { get; }
		protected abstract Server.BCDocRefType DocRefType { get; }
		protected abstract Server.BCCollection<Server.BCPropertyDef> NavigationViewPropertyDefs { get; }
		protected abstract IEnumerable<Server.BCDocumentType> IncludedDocumentTypes { get; }
		protected abstract PresenterDataTableHolder DataTableHolder { get; }

		#endregion

		#region [ Public methods/fields ]
		public NewRowPostProcessorDelegate NewRowPostProcessor { get; set; }

		public DelayedRowProcessorDelegate DelayedRowProcessor { get; set; }

		public DataColumn ReferenceDirectionColumn 
		{
			get{ return refDirectionColumn; }
		}
		#endregion

		#region [ Internal data ]
		protected readonly DataTable dataTable = new DataTable(DataTableName);
		protected DataColumn refDirectionColumn = new DataColumn(RefDirectionColumnName, typeof(string));
		#endregion

		#region [ IDisposable ]

		protected bool Disposed { get; private set; }

		void IDisposable.Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Only sets the flag; this class holds no collection of its own to release.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if (!Disposed)
			{
				Disposed = true;
			}
		}

		#endregion

		#region [ IDocumentSetPresenter methods ]

		DataTable IDocumentSetPresenter.Data
		{
			get { return dataTable; }
		}
		
		string IDocumentSetPresenter.GetDocumentIdForRow(DataRow row)
		{
			return DataTableHolder.GetDocumentIdForRow(row);
		}

		private bool UseAdditionalFiltering { get; set; }

		void IDocumentSetPresenter.SetAdditionalFiltering(bool useAF)
		{
			// not yet defined
		}

		void IDocumentSetPresenter.RefreshData()
		{
			// Rows are cleared and accepted before loading, so a refresh never mixes old and new
			// results.
			dataTable.Rows.Clear();
			dataTable.AcceptChanges();

			dataTable.BeginLoadData();
			try
			{
				try
				{
					bool isTagDocumentType = CurrentDocument.DocumentType.ID.Equals(TagDocumentType.ID, StringComparison.Ordinal);
					// A missing reference set counts as incoming; a set whose flag is null counts
					// as outgoing.
					bool readSettingsIsIncoming = 
						environmentSettings.referenceSet == null ||
						(environmentSettings.referenceSet.refenceIsIncomingForDocument??false);

					// Tag documents invert the setting. For a non-tag document with incoming
					// settings this is true, so the outgoing rows are flagged; for a tag document
					// with the same settings, the incoming rows are flagged instead.
					bool docRefWrongDirection = (isTagDocumentType ? !readSettingsIsIncoming : readSettingsIsIncoming);

					// The boolean argument selects the direction, so the first query's rows are
					// marked In and the second's Out; each result collection is disposed after
					// appending.
					using( BCReadOnlyCollection<BCDocument> queryResult = Models.Utilities.GetReferencedDocuments(Repository, CurrentDocument.Name, DocRefType, IncludedDocumentTypes, true, NavigationViewPropertyDefs))
					{
						
						AppendQueryResult(queryResult, true, !bidirectional && !docRefWrongDirection);
					}
					using (BCReadOnlyCollection<BCDocument> queryResult = Models.Utilities.GetReferencedDocuments(Repository, CurrentDocument.Name, DocRefType, IncludedDocumentTypes, false, NavigationViewPropertyDefs))
					{
						AppendQueryResult(queryResult, false, !bidirectional & docRefWrongDirection);
					}
				}
				finally
				{
					// Accepts whatever rows were appended, even if a query throws, before the
					// outer finally ends load mode.
					dataTable.AcceptChanges();
				}
			}
			finally
			{
				dataTable.EndLoadData();
			}

		}

		void IAsyncDocumentSetPresenter.PopulateRow(DataRow row)
		{
			if (row == null)
				throw new ArgumentNullException("row");


			if(DelayedRowProcessor != null)
				DelayedRowProcessor(row);

		}

		#endregion


		/// <summary>
		/// Adds one row per result and tags it with refDir. When directionIsWrong, it appends the
		/// wrong-direction message to any existing RowError with a separator, e.g. X becomes X |
		/// message. The post-processor runs after tagging, so it sees the direction and error, and
		/// may remove the row from DataTableHolder.Table.
		/// </summary>
		private void AppendQueryResult(BCReadOnlyCollection<BCDocument> queryResult, bool incomingRefs, bool directionIsWrong)
		{
			string refDir = incomingRefs ? AbstractReferencedDocumentListPresenter.IncomingDirectionString : AbstractReferencedDocumentListPresenter.OutgoingDirectionString;
            
			var allRowsEnumerable = queryResult.GetMultipleRowColumns(0, -1).OfType<object>();

			int docIndex = 0;
			foreach ( var objCol in allRowsEnumerable)
			{
                object[] row = (object[]) objCol;
                var tableRow = DataTableHolder.AddNewTableRow(row);
				tableRow[this.refDirectionColumn.Ordinal] = refDir;
				if (directionIsWrong)
				{
					string s = tableRow.RowError;
					if (!string.IsNullOrEmpty(tableRow.RowError))
						s += " | ";
					s += AssetManagement_UI_Common.AbstractReferencedDocumentListPresenter_ErrorMessage_WrongReferenceDirection;
					tableRow.RowError = s;
				}
				if (NewRowPostProcessor != null)
				{
					bool removeFromView;
					NewRowPostProcessor(row, tableRow, out removeFromView);
					if (removeFromView)
						DataTableHolder.Table.Rows.Remove(tableRow);
				}

				++docIndex;
			}
		}

		#region [ Post-processing  ]

		public delegate void DelayedRowProcessorDelegate(DataRow tableRow);

		public delegate void NewRowPostProcessorDelegate(object[] fetchedRow, DataRow tableRow, out bool remove);
		#endregion
	}
}
