/*
 * Loads a document collection into a data table in batches. The Documents setter clears the table
 * and rewinds the fetch position. Each FetchNext call then appends rows until a batch's worth
 * survive, converting server row columns through DataTableHolder and letting NewRowPostProcessor
 * drop rows. nextFetchStart and documentsCount decide AllFetched. The batch size is read once, in
 * the constructor, from the registry, with 250 as the fallback. Subclasses supply the table
 * holder, refresh and filtering, and DelayedRowProcessor fills in rows later through PopulateRow.
 */
using System;
using System.Collections.Generic;
using System.Data;
using InnoCielo = FenveTor.InnoCielo.Meridian;
using System.Linq;
using Server = FenveTor.InnoCielo.Meridian.Server;
using Common = FenveTor.AssetManagement.Common;
using log4net;
using Microsoft.Win32;

namespace FenveTor.AssetManagement.UICommon
{
	public abstract class AbstarctFragmentingDocumentSetPresenter : IAsyncFragmentingDocumentSetPresenter
	{
		#region [ Fields ]

		/// <summary>
		/// Batch size from GetDefaultPageSize; it is fixed for the presenter's lifetime and is also
		/// reported as FetchSize.
		/// </summary>
		private readonly int defaultFetchSize;
		private Server.BCCollectionBase<Server.BCDocument> documents;
		/// <summary>
		/// Index in documents where the next batch starts; it advances by the requested count, not
		/// by the number of rows kept.
		/// </summary>
		private int nextFetchStart;
		/// <summary>
		/// Cached when Documents is set, so the fetch bounds never reread the collection.
		/// </summary>
		private int documentsCount;

        #region ----- Fetch 시 문서수 변경 -----
        private const string m_szComponentSec = @"AssetManagement";
        private const string m_szKeyName = @"ItemsToFind";
        #endregion
		#endregion

		#region [ Private constructors]

		#endregion //Private constructors

		#region [ Protexted abstract ]
		protected abstract PresenterDataTableHolder DataTableHolder { get; }
		protected abstract void RefreshData();
		protected abstract void SetAdditionalFiltering(bool useAF);
		#endregion //Protexted abstract

		#region [ Logger ]
		private static readonly ILog logger = LogManager.GetLogger(typeof (AbstarctFragmentingDocumentSetPresenter));
		#endregion //Logger

		#region [ Public constructors]

		protected AbstarctFragmentingDocumentSetPresenter()
		{
            #region ----- Fetch 시 문서수 변경 -----
            this.defaultFetchSize = GetDefaultPageSize();
            #endregion
		}

        #region ----- Fetch 시 문서수 변경 -----
        /// <summary>
        /// Reads ItemsToFind under the active product's AssetManagement component key, opening it
        /// first with true and then with false as the last argument. Only a DWord value of at least
        /// 10 is used: 500 stays 500, while 5, another value kind, a missing product or key, or any
        /// exception gives 250.
        /// </summary>
        private int GetDefaultPageSize()
        {
            int iPageSize = 250;
            string szProductName = Common.RegistryHelper.GetActiveProductName();
            if (szProductName != null)
            {
                RegistryKey key = Common.RegistryHelper.OpenProductComponentKey(szProductName, m_szComponentSec, true);
                if (key == null)
                    key = Common.RegistryHelper.OpenProductComponentKey(szProductName, m_szComponentSec, false);
                if (key != null)
                {

                    try
                    {
                        if (key.GetValueKind(m_szKeyName) == RegistryValueKind.DWord)
                        {
                            object value = key.GetValue(m_szKeyName);
                            if (value != null)
                            {
                                iPageSize = (int)value;
                                if (iPageSize < 10)
                                    iPageSize = 250;
                            }
                        }
                    }
                    catch 
                    {
                        iPageSize = 250;
                    }

                    // The key is closed whether or not reading failed, because the catch swallows
                    // the error.
                    key.Close();
                    key = null;
                }
            }
            return iPageSize;
        }
        #endregion
		#endregion //Public constructors

		#region IDisposable implementation

		/// <summary>
		/// Finalizes an instance of the <see cref="AbstarctFragmentingDocumentSetPresenter"/> class.
		/// </summary>
		~AbstarctFragmentingDocumentSetPresenter()
		{
		    Dispose(false);
		}


        public NewRowPostProcessorDelegate NewRowPostProcessor { get; set; }

		public DelayedRowProcessorDelegate DelayedRowProcessor { get; set; }

		protected bool Disposed { get; private set; }

		void IDisposable.Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}


		/// <summary>
		/// Only the managed path releases the document collection; the finalizer path just marks
		/// the object disposed.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if (!Disposed)
			{
				if (disposing)
				{
					if (documents != null && !documents.IsDisposed)
					{
						documents.Dispose();
						documents = null;
					}
				}
				Disposed = true;
			}
		}
		#endregion

		#region IDocumentSetPresenter members

	    DataTable IDocumentSetPresenter.Data
		{
			get { return DataTableHolder.Table; }
		}
		

	    string IDocumentSetPresenter.GetDocumentIdForRow(DataRow row)
		{
			return DataTableHolder.GetDocumentIdForRow(row);

		}
		void IDocumentSetPresenter.RefreshData()
		{
			RefreshData();
		}

		void IDocumentSetPresenter.SetAdditionalFiltering(bool useAF)
		{
			SetAdditionalFiltering(useAF);
		}
		#endregion

		#region IFragmentingDocumentSetPresenter members

		void IFragmentingDocumentSetPresenter.FetchNext()
		{
			FetchNext(defaultFetchSize);
		}

		int IFragmentingDocumentSetPresenter.FetchSize
		{
			get { return defaultFetchSize; }
		}

		bool IFragmentingDocumentSetPresenter.AllFetched
		{
			get
			{
				// Also true while no collection is set, so FetchNext returns 0 before any
				// Documents assignment.
				return Documents == null || nextFetchStart >= documentsCount;
			}
		}
		#endregion

		#region [ IAsyncDocumentSetPresenter  ]

		void IAsyncDocumentSetPresenter.PopulateRow(DataRow row)
		{
			if (row == null)
				throw new ArgumentNullException("row");
			if(DelayedRowProcessor != null)
				DelayedRowProcessor(row);
		}
		#endregion //IAsyncDocumentSetPresenter  

		#region [ Public props  ]

		public Server.BCCollectionBase<Server.BCDocument> Documents
		{
			get
			{
				return documents;
			}
			set
			{
				// The field is nulled and the rows cleared before the new collection is stored, so
				// AllFetched reads true in between; a null value leaves documentsCount at 0.
				documents = null;
				DataTableHolder.Table.Rows.Clear();
                DataTableHolder.Table.AcceptChanges();
				FetchingReset();
				documents = value;
				documentsCount = documents != null ? documents.Count : 0;
			}
		}
		#endregion //Public props  

		#region [ Private instrument  ]
		/// <summary>
		/// Appends rows for documents fetchStart up to fetchStart+fetchSize and returns how many
		/// stayed after post-processing. Returns 0 without touching the table when no collection is
		/// set, the start is past the end, or the size is below 1.
		/// </summary>
		private int FetchNext(int fetchStart, int fetchSize)
		{
			if (Documents == null || fetchStart >= documentsCount || fetchSize < 1)
				return 0;

            DataTable table = DataTableHolder.Table;

			table.BeginLoadData();

			try
			{
				// Clamps the batch to the end: with 600 documents, start 500 and size 250, only
				// 100 are requested.
				if (fetchStart + fetchSize > documentsCount)
					fetchSize = documentsCount - fetchStart;

				// Each element is one document's column values, in the order DataTableHolder maps
				// onto table columns.
				var allRowsEnumerable = Documents.GetMultipleRowColumns(fetchStart, fetchSize).OfType<object>();
				    
				int countNotRemoved = 0;
				int aDocIndex = table.Rows.Count - 1;
				foreach ( var tmp in allRowsEnumerable )
				{
					aDocIndex++;
				    object[] row = (object[]) tmp;
				    DataRow tableRow = DataTableHolder.AddNewTableRow(row);

					if(NewRowPostProcessor == null)
					{
						countNotRemoved++;
					}
					else
					{
						bool removeFromView;
						// The post-processor sees the raw values and the added row; a removed row
						// is not counted toward the batch.
						NewRowPostProcessor(row, tableRow, out removeFromView);
					    if (removeFromView)
					        table.Rows.Remove(tableRow);
					    else
					        countNotRemoved++;
					}
				}

				// Commits the added rows so they are not left in the Added state.
				table.AcceptChanges();
				return countNotRemoved;
			}
			finally
			{
				table.EndLoadData();
			}
		}

        /// <summary>
        /// Keeps fetching until fetchCount rows survive post-processing or the collection ends, and
        /// each pass asks only for the shortfall. With 250 requested and 50 of the first 250
        /// removed, the next pass fetches documents 250 to 299. Because nextFetchStart always
        /// advances, the loop ends even if every row is removed.
        /// </summary>
        private int FetchNext(int fetchCount)
		{
			if (((IFragmentingDocumentSetPresenter)this).AllFetched)
				return 0;
			int fetchesCountAll = 0;
			while (!((IFragmentingDocumentSetPresenter)this).AllFetched && fetchCount > 0)
			{
				int fetchesCount = FetchNext(nextFetchStart, fetchCount);
				nextFetchStart += fetchCount;
				fetchesCountAll += fetchesCount;
				fetchCount -= fetchesCount;
			}
			return fetchesCountAll;
		}

 		/// <summary>
 		/// Only rewinds the position and clears rows; documentsCount is set by the Documents setter
 		/// after this call.
 		/// </summary>
 		private void FetchingReset()
		{
			nextFetchStart = 0;
		    DataTable table = DataTableHolder.Table;
			table.BeginLoadData();
			try
			{
			    table.Rows.Clear();
			}
			finally
			{
			    table.EndLoadData();
			}
		}

		#endregion

		#region [ Post-processing  ]

		/// <summary>
		/// Setting remove to true takes the new row out of the table, and it then does not count
		/// toward the fetch total.
		/// </summary>
		public delegate void NewRowPostProcessorDelegate(object[] fetchedRow, DataRow tableRow, out bool remove);

		public delegate void DelayedRowProcessorDelegate(DataRow tableRow);
		#endregion
    }
}
