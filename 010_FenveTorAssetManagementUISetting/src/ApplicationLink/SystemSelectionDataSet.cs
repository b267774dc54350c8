/*
 * Keeps the selectable systems and their versions in two tables linked by name through the
 * relation VersionByName. The relation is created without constraints, so duplicate system names
 * and versions whose name has no system row are both accepted; the relation serves only to
 * navigate from a system to its versions. Typed row classes wrap the columns: their string
 * properties store null as DBNull and read DBNull back as null. A version is added under a system
 * row by copying that row's name value.
 */
using System;
using System.Data;

namespace FenveTor.AssetManagement.UI.Settings.ApplicationLink
{
	/// <summary>
	/// Typed data set behind the system name and version selectors: the supported systems and, through
	/// the relation VersionByName, the versions of each.
	/// </summary>
	public class SystemSelectionDataSet : DataSet
	{
		public SystemSelectionDataSet()
		{
			DataSetName = "SystemSelectionDataSet";
			// Both tables must exist before the relation is built, because the relation takes
			// their name columns.
			SystemName = new SystemNameDataTable();
			SystemVersion = new SystemVersionDataTable();
			Tables.Add(SystemName);
			Tables.Add(SystemVersion);
			// Passing false skips the unique constraint on SystemName.name and the foreign key on
			// SystemVersion.name.
			Relations.Add(new DataRelation("VersionByName", SystemName.nameColumn, SystemVersion.nameColumn, false));
		}

		public SystemNameDataTable SystemName { get; private set; }

		public SystemVersionDataTable SystemVersion { get; private set; }

		public class SystemNameDataTable : DataTable
		{
			public SystemNameDataTable() : base("SystemName")
			{
				nameColumn = Columns.Add("name", typeof(string));
				descriptionColumn = Columns.Add("description", typeof(string));
			}

			public DataColumn nameColumn { get; private set; }

			public DataColumn descriptionColumn { get; private set; }

			/// <summary>
			/// The cast succeeds only because NewRowFromBuilder below creates a SystemNameRow.
			/// </summary>
			public SystemNameRow NewSystemNameRow() { return (SystemNameRow)NewRow(); }

			public void AddSystemNameRow(SystemNameRow row) { Rows.Add(row); }

			/// <summary>
			/// The row is added at once and returned, so it can be passed to AddSystemVersionRow as
			/// the parent.
			/// </summary>
			public SystemNameRow AddSystemNameRow(string name, string description)
			{
				SystemNameRow row = NewSystemNameRow();
				row.name = name;
				row.description = description;
				Rows.Add(row);
				return row;
			}

			protected override Type GetRowType() { return typeof(SystemNameRow); }

			/// <summary>
			/// GetRowType and this override make NewRow produce typed rows; without them the casts
			/// in both tables throw InvalidCastException.
			/// </summary>
			protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new SystemNameRow(builder); }
		}

		public class SystemVersionDataTable : DataTable
		{
			public SystemVersionDataTable() : base("SystemVersion")
			{
				nameColumn = Columns.Add("name", typeof(string));
				versionColumn = Columns.Add("version", typeof(string));
				descriptionColumn = Columns.Add("description", typeof(string));
			}

			public DataColumn nameColumn { get; private set; }

			public DataColumn versionColumn { get; private set; }

			public DataColumn descriptionColumn { get; private set; }

			public SystemVersionRow AddSystemVersionRow(SystemNameRow parentSystemNameRowByVersionByName, string version, string description)
			{
				SystemVersionRow row = (SystemVersionRow)NewRow();
				// The parent must belong to a SystemNameDataTable, or this cast throws; the name
				// value is copied as stored, so it may be DBNull.
				row[nameColumn] = parentSystemNameRowByVersionByName[((SystemNameDataTable)parentSystemNameRowByVersionByName.Table).nameColumn];
				row.version = version;
				row[descriptionColumn] = description;
				Rows.Add(row);
				return row;
			}

			protected override Type GetRowType() { return typeof(SystemVersionRow); }

			protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new SystemVersionRow(builder); }
		}

		public class SystemNameRow : DataRow
		{
			internal SystemNameRow(DataRowBuilder builder) : base(builder) { }

			public string name
			{
				get { return this["name"] as string; }
				set { this["name"] = (object)value ?? DBNull.Value; }
			}

			public string description
			{
				get { return this["description"] as string; }
				set { this["description"] = (object)value ?? DBNull.Value; }
			}
		}

		public class SystemVersionRow : DataRow
		{
			internal SystemVersionRow(DataRowBuilder builder) : base(builder) { }

			public string version
			{
				get { return this["version"] as string; }
				set { this["version"] = (object)value ?? DBNull.Value; }
			}
		}
	}
}
