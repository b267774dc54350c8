/*
 * Defines a typed DataSet with a single Tag table. Each row holds an object's id and name, a tag
 * id and type, link and in-file flags, and a numeric and text status. The overridden row factory
 * makes every row the table creates a TagRow, so the typed accessors work on it.
 */
using System;
using System.Data;

namespace FenveTor.AssetManagement.Models
{
    /// <summary>
    /// Typed data set of the tag synchronizer: one Tag row per drawing tag or vault object.
    /// </summary>
    public partial class AutoCadTagSynchronizerDataSet : DataSet
    {
        public AutoCadTagSynchronizerDataSet()
        {
            DataSetName = "AutoCadTagSynchronizerDataSet";
            // The table is created, kept in the Tag property and registered with the set in one
            // step, so Tag and Tables["Tag"] are the same instance.
            Tables.Add(Tag = new TagDataTable());
        }

        public TagDataTable Tag { get; private set; }

        public partial class TagDataTable : DataTable
        {
            public TagDataTable() : base("Tag")
            {
                // No column has a default value, so a fresh row holds DBNull in every cell until
                // it is set.
                Columns.Add("ObjectId", typeof(string));
                Columns.Add("ObjectName", typeof(string));
                Columns.Add("Id", typeof(string));
                Columns.Add("Type", typeof(string));
                Columns.Add("Referenced", typeof(bool));
                Columns.Add("ExistsInFile", typeof(bool));
                Columns.Add("StatusNumber", typeof(byte));
                Columns.Add("Status", typeof(string));
            }

            public TagRow NewTagRow()
            {
                // The cast holds because NewRowFromBuilder below builds a TagRow for every NewRow
                // call.
                return (TagRow)NewRow();
            }

            public void AddTagRow(TagRow row)
            {
                Rows.Add(row);
            }

            protected override Type GetRowType()
            {
                return typeof(TagRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new TagRow(builder);
            }
        }

        public partial class TagRow : DataRow
        {
            internal TagRow(DataRowBuilder builder) : base(builder) { }

            /// <summary>
            /// Unlike the other getters this is a direct cast, which throws on a DBNull cell; check
            /// IsObjectIdNull before reading it.
            /// </summary>
            public string ObjectId { get { return (string)this["ObjectId"]; } set { this["ObjectId"] = value; } }
            public string ObjectName { get { return this["ObjectName"] as string; } set { this["ObjectName"] = value; } }
            public string Id { get { return this["Id"] as string; } set { this["Id"] = value; } }
            public string Type { get { return this["Type"] as string; } set { this["Type"] = value; } }
            /// <summary>
            /// DBNull fails the as-conversion, so an unset flag reads as false and an unset
            /// StatusNumber as 0.
            /// </summary>
            public bool Referenced { get { return this["Referenced"] as bool? ?? false; } set { this["Referenced"] = value; } }
            public bool ExistsInFile { get { return this["ExistsInFile"] as bool? ?? false; } set { this["ExistsInFile"] = value; } }
            public byte StatusNumber { get { return this["StatusNumber"] as byte? ?? 0; } set { this["StatusNumber"] = value; } }
            public string Status { get { return this["Status"] as string; } set { this["Status"] = value; } }

            public bool IsObjectIdNull()
            {
                return IsNull("ObjectId");
            }
        }
    }
}
