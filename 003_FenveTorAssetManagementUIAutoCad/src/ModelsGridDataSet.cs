/*
 * Defines the typed data set behind the tag sync grid: a single Tag table whose column captions
 * become grid headers and report captions. Defaults on the flag and status columns let the typed
 * getters read new rows, and a row factory makes every new row a TagRow.
 */
using System;
using System.Data;

namespace FenveTor.AssetManagement.UI
{
  /// <summary>
  /// Typed data set of the tag sync grid: one Tag row per tag id, vault object or drawing object.
  /// </summary>
  public partial class ModelsGridDataSet : DataSet
  {
    public ModelsGridDataSet()
    {
      DataSetName = "ModelsGridDataSet";
      Tables.Add(Tag = new TagDataTable());
    }

    public TagDataTable Tag { get; private set; }

    public partial class TagDataTable : DataTable
    {
      public TagDataTable() : base("Tag")
      {
        Columns.Add("Id", typeof(string)).Caption = "Tag ID";
        Columns.Add("Type", typeof(string)).Caption = "Type";
        Columns.Add("TypeInVault", typeof(string)).Caption = "Type in Vault";
        Columns.Add("TypeInFile", typeof(string)).Caption = "Type in File";
        Columns.Add("ExistsInFile", typeof(bool)).Caption = "In File";
        // These defaults matter because ExistsInFile, Referenced, CustomDataIsPopulated and
        // StatusNumber are read through direct casts, which throw on DBNull.
        Columns["ExistsInFile"].DefaultValue = false;
        // ObjectId gets no caption, so its caption is the column name.
        Columns.Add("ObjectId", typeof(string));
        Columns.Add("ObjectName", typeof(string)).Caption = "Object Name";
        Columns.Add("ObjectDisplayName", typeof(string)).Caption = "Object";
        Columns.Add("Referenced", typeof(bool)).Caption = "Linked";
        Columns["Referenced"].DefaultValue = false;
        // CustomDataIsPopulated starts false; the form asks the presenter for custom values only
        // for rows where it is still false.
        Columns.Add("CustomDataIsPopulated", typeof(bool)).DefaultValue = false;
        Columns.Add("StatusNumber", typeof(byte)).DefaultValue = (byte)0;
        Columns.Add("Status", typeof(string)).Caption = "Status";
      }

      public TagRow NewTagRow()
      {
        // The cast holds because NewRowFromBuilder builds a TagRow for every new row.
        return (TagRow)NewRow();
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
      /// String setters store DBNull for null and the getters turn DBNull back into null, so null
      /// round-trips through every string column.
      /// </summary>
      public string Id { get { return this["Id"] as string; } set { this["Id"] = (object)value ?? DBNull.Value; } }
      public string Type { get { return this["Type"] as string; } set { this["Type"] = (object)value ?? DBNull.Value; } }
      public string TypeInVault { get { return this["TypeInVault"] as string; } set { this["TypeInVault"] = (object)value ?? DBNull.Value; } }
      public string TypeInFile { get { return this["TypeInFile"] as string; } set { this["TypeInFile"] = (object)value ?? DBNull.Value; } }
      /// <summary>
      /// The direct cast works on rows from NewTagRow thanks to the column default; a cell set to
      /// DBNull makes it throw.
      /// </summary>
      public bool ExistsInFile { get { return (bool)this["ExistsInFile"]; } set { this["ExistsInFile"] = value; } }
      public string ObjectId { get { return this["ObjectId"] as string; } set { this["ObjectId"] = (object)value ?? DBNull.Value; } }
      public string ObjectName { get { return this["ObjectName"] as string; } set { this["ObjectName"] = (object)value ?? DBNull.Value; } }
      public string ObjectDisplayName { get { return this["ObjectDisplayName"] as string; } set { this["ObjectDisplayName"] = (object)value ?? DBNull.Value; } }
      public bool Referenced { get { return (bool)this["Referenced"]; } set { this["Referenced"] = value; } }
      public bool CustomDataIsPopulated { get { return (bool)this["CustomDataIsPopulated"]; } set { this["CustomDataIsPopulated"] = value; } }
      public byte StatusNumber { get { return (byte)this["StatusNumber"]; } set { this["StatusNumber"] = value; } }
      public string Status { get { return this["Status"] as string; } set { this["Status"] = (object)value ?? DBNull.Value; } }

      /// <summary>
      /// These test for DBNull directly; since the setters map null to DBNull, they agree with a
      /// null check on the matching getter.
      /// </summary>
      public bool IsIdNull() { return IsNull("Id"); }
      public bool IsObjectIdNull() { return IsNull("ObjectId"); }
      public bool IsTypeInVaultNull() { return IsNull("TypeInVault"); }
      public bool IsTypeInFileNull() { return IsNull("TypeInFile"); }
    }
  }
}
