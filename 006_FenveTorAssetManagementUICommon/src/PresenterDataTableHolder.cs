using System;
using System.Collections.Generic;
using InnoCielo = FenveTor.InnoCielo.Meridian;
using AssetManagement = FenveTor.AssetManagement;
using Common = FenveTor.AssetManagement.Common;
using System.Data;
using System.ComponentModel;
using Names = FenveTor.AssetManagement.Common.Names.Propeties;
using Server = FenveTor.InnoCielo.Meridian.Server;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.AssetManagement.UICommon
{

    /// <summary>
    /// Maps the positions of fetched property values to columns of a DataTable. Keeps that map in
    /// step with later column adds and removals.
    /// </summary>
    public class PresenterDataTableHolder : IDisposable
    {
        #region [ Container element member naming ]
        public const string HiddenAttributeName = "Hidden";
        #endregion

        #region [ Settings  ]
        /// <summary>
        /// Always dropped: these never get a column.
        /// </summary>
        private static readonly HashSet<string> serviceProperties =
            new HashSet<string>
            {
                Names.IsFolder.name, Names.IconIndex.name, Names.IsUnderRevision.name, Names.ContextPath.name, Names.StatusFlags.name, Names.IsHybrid.name,
                Names.ParentId.name, Names.DocTypeId.name, Names.DocLockId.name, Names.FolderTypeId.name
            };

        private static readonly HashSet<string> workAreaOnlyProperties =
            new HashSet<string>
            { Names.WorkPackage.name, Names.WorkPackagePath.name, Names.SubmitReleaseContext.name };

        /// <summary>
        /// Added first and hidden, before any property definition. Fetched rows must start with
        /// these four values in this order.
        /// </summary>
        private static readonly List<Names.Names> autoPropertyNames
            = new List<Names.Names>
            {
                Names.ObjectId, Names.ClassID, Names.Name, Names.DisplayName
            };

        /// <summary>
        /// Map value for a property with no column; the Remove handler also writes -1.
        /// </summary>
        private static readonly int DroppedColumnIndex = -1;
        #endregion

        #region [ Data members ]
        private readonly DataTable dataTable;
        /// <summary>
        /// Copy of the column order. It is needed on Remove, because the removed column is already
        /// gone from the table and its old index can only be found here.
        /// </summary>
        private List<DataColumn> columnCollectionShadow;
        #endregion

        #region [ Properties  ]
        public Server.BCCollectionBase<Server.BCPropertyDef> PropertyDefs { get; private set; }
        #endregion

        #region [ Data members ]
        private readonly List<string> excludedColumns = new List<string>();
        /// <summary>
        /// One entry per fetched value position; the value is a column index or DroppedColumnIndex.
        /// </summary>
        private List<int> propertyToColumnMap = new List<int>();

        #endregion

        #region [ Constructors  ]

        public PresenterDataTableHolder(DataTable dataTable, Server.BCCollectionBase<Server.BCPropertyDef> propertyDefs)
        {
            if (dataTable == null)
                throw new ArgumentNullException("dataTable");
            if (propertyDefs == null)
                throw new ArgumentNullException("propertyDefs");

            // Columns are built before the CollectionChanged subscription. The handler uses
            // columnCollectionShadow, which exists only once SyncColumns finishes.
            this.dataTable = dataTable;
            PropertyDefs = propertyDefs;

            // The collection is now set up for notification
            SyncColumns(propertyDefs);   // first we should do this manually, because

            // if the "PropertyToColumnMap" will be empty, following subscription will not work
            dataTable.Columns.CollectionChanged += new CollectionChangeEventHandler(this.ColumnsCollectionChangeEventHandler);
        }


        /// <summary>
        /// Finalizes an instance of the <see cref="PresenterDataTableHolder"/> class.
        /// </summary>
        ~PresenterDataTableHolder()
        {
            Dispose(false);
        }
        #endregion

        #region [ IDisposable ]

        /// <summary>
        /// Gets a value indicating whether this <see cref="PresenterDataTableHolder"/> is disposed.
        /// </summary>
        protected bool Disposed { get; private set; }

        void IDisposable.Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">if set to <c>true</c> [disposing].</param>
        protected virtual void Dispose(bool disposing)
        {
            if (!Disposed)
            {
                if (disposing)
                {
                    PropertyDefs = null;
                }
                Disposed = true;
            }
        }
        #endregion

        #region [ Properties  ]

        public DataTable Table { get { return dataTable; } }

        #endregion

        #region [ Collection elements removal  ]

        public void RemoveColumns(IEnumerable<string> columnNames)
        {
            foreach (string name in columnNames)
            {
                if (dataTable.Columns.Contains(name))
                    dataTable.Columns.Remove(name);
            }
        }

        public void UnhideColumns(IEnumerable<string> columnNames)
        {
            foreach (string name in columnNames)
            {
                DataColumn dc = dataTable.Columns[name];
                if (dc != null)
                    dc.ExtendedProperties.Remove(HiddenAttributeName);
            }
        }
        #endregion

        #region [ Recognition of addressee (of a columns)  ]

        public string GetDocumentIdForRow(DataRow row)
        {
            if (row == null)
            {
                throw new ArgumentNullException("row");
            }
            if (row.Table != dataTable)
            {
                // Only rows of this holder's own table are accepted.
                throw new ArgumentOutOfRangeException();
            }
            int objIDcolumn = dataTable.Columns.IndexOf(Common.Names.Propeties.ObjectId.name);
            // No row can be identified without the ObjectId column.
            if (objIDcolumn < 0)
            {
                throw new Common.AssetManagementException();//Critical!
            }
            return row[objIDcolumn].ToString();
        }
        #endregion

        #region [ Private instrumental methods ]

        /// <summary>
        /// Builds columns in order: auto columns first, then one per property definition. This
        /// keeps propertyToColumnMap indices equal to fetched value positions.
        /// </summary>
        private void SyncColumns(Server.BCCollectionBase<Server.BCPropertyDef> propertyDefs)
        {

            // The first columns are generic--they will display regardless of the query view properties

            foreach (Names.Names nm in autoPropertyNames)
            {
              
                AddColumn(nm.name, nm.displayName, "", false);
            }
            if (propertyDefs.Count > 0)
            {
                // Exclusions come from the repository, so they apply only when at least one
                // definition exists.
                Server.BCRepository repository = propertyDefs[0].Repository;
                #region ----- WorkIsolation 에서 작업 확인시 UnderRevisionBy , ToDoPerson 으로 재설정 -----

                var aStr = repository.WorkIsolationMode ? Names.ToDoPerson.name : Names.UnderRevisionBy.name;
                if (!this.excludedColumns.Contains(aStr))
                    this.excludedColumns.Add(aStr);
                #endregion
                if (repository.DisableWorkAreas)
                    this.excludedColumns.AddRange(PresenterDataTableHolder.workAreaOnlyProperties);
            }

            foreach (Server.BCPropertyDef pd in propertyDefs)
            {
                AddColumn(pd);
            }
            var columnArray = new DataColumn[dataTable.Columns.Count];
            dataTable.Columns.CopyTo(columnArray, 0);
            // The shadow starts equal to the table's current columns.
            columnCollectionShadow = new List<DataColumn>(columnArray);

        }

        private DataColumn AddDroppedColumn(Server.BCPropertyDef propDef)
        {
            return AddColumn(propDef.Name, propDef.DisplayName, propDef.PropertySet.Name, true);
        }

        private DataColumn AddColumn(Server.BCPropertyDef propDef)
        {
            return AddColumn(propDef.Name, propDef.DisplayName, propDef.PropertySet.Name, true);
        }


        #region [ В общем случае имена элементов коллекции не заранее известны , рассматриваем текущее множество имен и вводим новые для новых свойств (мы не учитываем возможг переименования)]

        // в общем cлучае столбцы не заранее известны и
        // мы "объявляем" столбцы как только обнаруживаем новые {документ:свойство} которых до того не было
        #endregion

        /// <summary>
        /// Adds the column meta-entry to the local pruduct mosh.
        /// </summary>
        /// <param name="name">name ~ "Name" ~ bc50012</param>
        /// <param name="caption">~ "Name" ~ Property Value</param>
        /// <param name="szPropSetName"><see cref="FenveTor.InnoCielo.Meridian.Server.BCPropertyDef.PropertySet"/>/"Name"</param>
        /// <param name="visible"><para>set true to make visible</para> <para>set false to concealowing errors of naming (in MQL, e.g.)</para></param>
        /// <returns></returns>
        private DataColumn AddColumn(string name, string caption, string szPropSetName, bool visible)
        {
            // создаем новую колонку, подбирая унникальный отображаемый заголовок (подписей столбцов м.б. >1 равных в запросах;
            // заголовок колонки не может пустым, вместо этого подставляемся системной константы value в заголовки )


            // So far the collection contains predefined list of generic columns; 
            // some additional ("network") columns [containing service properties] 
            // may exist, so we need excludes them from mosh

            if (string.IsNullOrEmpty(name))
                throw new ArgumentOutOfRangeException("name");
            // Every call appends exactly one map entry, including dropped and repeated names, so
            // the map stays aligned with value positions.
            if (serviceProperties.Contains(name) || excludedColumns.Contains(name))
            {
                propertyToColumnMap.Add(DroppedColumnIndex);
                return null;
            }

            // A repeated name maps to the existing column. A visible request unhides it; a hidden
            // request never hides it.
            if (this.dataTable.Columns.Contains(name)) // if value already exists 
            {
                int i = dataTable.Columns.IndexOf(name);
                this.propertyToColumnMap.Add(i);

                var dc = this.dataTable.Columns[i];
                if (visible && dc.ExtendedProperties.Contains(HiddenAttributeName)) // mark it as visible? 
                    dc.ExtendedProperties.Remove(HiddenAttributeName);

                return dc;
            }
            // Captions are kept unique separately from names.
            if (this.IsCaptionExist(caption)) // if the caption already exist 
                caption = this.CreateCaption(szPropSetName, name, caption); // change it


            // Add the column and hide it unless it is visible
            DataColumn dataColumn = dataTable.Columns.Add(name, typeof(string));    // "String" is so much generic as nothing
            dataColumn.Caption = caption;
            {
                if (!visible)
                    dataColumn.ExtendedProperties[HiddenAttributeName] = true;
            }
            // The new column is last, so its index is Count - 1.
            this.propertyToColumnMap.Add(dataTable.Columns.Count - 1);


            return dataColumn;
        }

        /// <summary>
        /// Слегка модифицирует "отображаемое имя (заголовок) колонки" для исключения совпадений
        /// </summary>
        /// <param name="szPropSetName"></param>
        /// <param name="szName"></param>
        /// <param name="szCaption"></param>
        /// <returns></returns>
        private string CreateCaption(string szPropSetName, string szName, string szCaption)
        {
            string szNewCaption;
            // Without a property set name, numeric suffixes are tried from 1 up: "Title" becomes
            // "Title 1", or "Title 2" if that is taken.
            if (string.IsNullOrEmpty(szPropSetName))
            {
                for (int i = 1; true; i++)
                {
                    szNewCaption = szCaption + " " + i.ToString();
                    if (!this.IsCaptionExist(szNewCaption))
                        break;
                }
            }
            else
            {
                {
                    string aRightPart = szName;
                    // With a set name, the set name and the last dot segment of the name are
                    // appended. Example: name "a.b.Title", set "Doc", caption "Title" gives
                    // "Title(Doc.Title)".
                    int v = aRightPart.LastIndexOf('.');
                    if (v >= 0)
                        aRightPart = aRightPart.Substring(v + 1);
                    szNewCaption = szCaption + "(" + szPropSetName + "." + aRightPart + ")";
                }
            }

            return szNewCaption;
        }

        /// <summary>
        /// looks into a resident data table for a column with specified caption
        /// </summary>
        /// <param name="szCaption">caption to look for</param>
        /// <returns></returns>
        private bool IsCaptionExist(string szCaption)
        {
            // Comparison is ordinal, so captions differing only in case count as distinct.
            foreach (System.Data.DataColumn dc in dataTable.Columns)
                if (string.Compare(dc.Caption, szCaption, StringComparison.Ordinal) == 0)
                    return true;

            return false;
        }
        #endregion

        #region [ Column script changes tracking (or whatever its name is) ]
        // intercept columns events

        private void ColumnsCollectionChangeEventHandler(object sender, CollectionChangeEventArgs e)
        {
            // Throws for any element that is not a DataColumn; a Refresh (Columns.Clear) has none.
            if (e.Action != CollectionChangeAction.Refresh && !(e.Element is DataColumn))
            {
                throw new ArgumentException(AssetManagement_UI_Common.PresenterDataTableHolder_ColumnsCollectionChangeEventHandler_ErrorMessage_UnexpectedArgumentType);
            }
            DataColumn dc = e.Element as DataColumn;

            switch (e.Action)
            {
                case CollectionChangeAction.Add:
                    // Map entries at or after the insertion index shift up by one.
                    int newIndex = dataTable.Columns.IndexOf(dc);
                    columnCollectionShadow.Insert(newIndex, dc);

                    for (int i = 0; i < propertyToColumnMap.Count; i++)
                    {
                        int idx = propertyToColumnMap[i];
                        if (idx >= newIndex)
                            propertyToColumnMap[i] = idx + 1;
                    }
                    break;
                case CollectionChangeAction.Remove:
                    // The index is read from the shadow before removing from it. Example: removing
                    // column 3 turns map value 5 into 4 and 3 into -1.
                    int delIndex = columnCollectionShadow.IndexOf(dc);
                    columnCollectionShadow.Remove(dc);

                    for (int i = 0; i < propertyToColumnMap.Count; i++)
                    {
                        int idx = propertyToColumnMap[i];
                        if (idx > delIndex)
                            propertyToColumnMap[i] = idx - 1;
                        else if (idx == delIndex)
                            propertyToColumnMap[i] = DroppedColumnIndex;
                    }

                    break;
                case CollectionChangeAction.Refresh:
                    // тяжелый случай, грубый перерасчет /* heavy, little bit rough */ propertyToColumnMap

                    propertyToColumnMap.Clear();
                    SyncColumns(PropertyDefs);

                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Builds one row from values ordered like propertyToColumnMap. Values mapped to
        /// DroppedColumnIndex are skipped, and a row longer than the map throws.
        /// </summary>
        public DataRow AddNewTableRow(object[] row)
        {
            DataRow tableRow = dataTable.NewRow();
            for (int jProp = 0; jProp < row.Length; jProp++)
            {
                int column = propertyToColumnMap[jProp];
                if (column != DroppedColumnIndex)
                {
                    // DateTime values are shown in local time.
                    if (row[jProp] is DateTime)
                        tableRow[column] = ((DateTime)row[jProp]).ToLocalTime();
                    else
                        tableRow[column] = row[jProp];
                }
            }

            // The row is added to the table at once; callers may remove it afterwards.
            dataTable.Rows.Add(tableRow);

            return tableRow;
        }

        #endregion
    }
}
