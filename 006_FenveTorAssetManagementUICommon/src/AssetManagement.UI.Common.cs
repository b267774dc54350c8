using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using Microsoft.Win32;

using log4net;

namespace FenveTor.AssetManagement.UICommon
{
  /// <summary>
  /// This class helps to save and restore the width of DataGridView columns. Useful in those cases
  /// when columns are created/added dynamically.
  /// </summary>
  public class DataGridViewColumnWidthMaintainer
  {
    /// <summary>
    /// A column delimiter used in Data property. It appears between the caption (HeaderText) and the
    /// width integer.
    /// </summary>
    private static readonly char fieldDelimiter = '\r';

    /// <summary>
    /// An item delimiter used in Data property. It appears between columns.
    /// </summary>
    private static readonly char itemDelimiter = '\n';

    // Because of the Data property these members are private.
    // This serves the problem that the public Data property contains all the necessary
    // information and Save and Restore operations synchronize with it. So while we separate
    // the major getter/setter to Data property, we need lower level access to the stored data.
    private class ColumnInfo
    {
      public string headerText;
      public int width;
    }
    private List<ColumnInfo> storedData;

    /// <summary>
    /// The saved column informations (width, headerText). This property is for storing the
    /// data in document properties easier.
    /// </summary>
    /// <value>
    /// The content of saved column informations. Each column is written as the header text,
    /// the field delimiter, the width of the column and the item delimiter.
    /// </value>
    public string Data
    {
      get
      {
        var builder = new System.Text.StringBuilder();
        if (storedData != null)
        {
          foreach (ColumnInfo item in storedData)
          {
            // Example: columns "Name" at 120 and "Size" at 80 give "Name\r120\nSize\r80\n"; the
            // setter reads this back into the same two entries.
            builder.Append(item.headerText)
              .Append(fieldDelimiter)
              .Append(item.width.ToString())
              .Append(itemDelimiter);
          }
        }
        return builder.ToString();
      }
      set
      {
        // Assigning always drops the previous layout first, so a null, empty or malformed value
        // leaves nothing stored.
        storedData = null;
        if (string.IsNullOrEmpty(value))
        {
          return;
        }
        // Empty entries are dropped, so the trailing item delimiter written by the getter does not
        // produce an extra item.
        string[] items = value.Split(new char[] { itemDelimiter }, StringSplitOptions.RemoveEmptyEntries);
        if (items.Length == 0)
        {
          return;
        }
        storedData = new List<ColumnInfo>(items.Length);
        foreach (string item in items)
        {
          // The split is limited to two parts at the first field delimiter; a second delimiter
          // would end up in the width text and fail parsing.
          string[] itemFields = item.Split(new char[] { fieldDelimiter }, 2);
          int width;
          // One malformed item discards the whole layout rather than keeping a partial one,
          // because Restore compares the full sequence of headers.
          if (itemFields.Length != 2 || !int.TryParse(itemFields[1], out width))
          {
            storedData = null;
            return;
          }
          storedData.Add(
            new ColumnInfo() { headerText = itemFields[0], width = width }
          );
        }
      }
    }

    /// <summary>
    /// Saves the width of columns.
    /// </summary>
    /// <param name="columns">The columns to save.</param>
    /// <exception cref="ArgumentNullException"><paramref name="columns"/> is null.</exception>
    public void Save(DataGridViewColumnCollection columns)
    {
      if (columns == null)
      {
        throw new ArgumentNullException("columns");
      }

      // An empty collection keeps the existing layout instead of clearing it.
      if (columns.Count <= 0)
      {
        return;
      }

      storedData = (columns.Count <= 0
        ? null
        : columns.OfType<DataGridViewColumn>()
          .Select(p => new ColumnInfo() { headerText = p.HeaderText, width = p.Width })
          .ToList()
        );
    }

    /// <summary>
    /// Saves the width of a column.
    /// </summary>
    /// <param name="column">The column to save.</param>
    /// <exception cref="ArgumentNullException"><paramref name="column"/> is null.</exception>
    public void Save(DataGridViewColumn column)
    {
      if (column == null)
      {
        throw new ArgumentNullException("column");
      }

      // Nothing is stored yet, or the column is not in a grid, so there is no stored entry to
      // update.
      if (storedData == null || column.DataGridView == null)
      {
        return;
      }
      // A column added after the layout was saved has no stored entry and is ignored.
      if (column.Index > storedData.Count - 1)
      {
        return;
      }
      ColumnInfo columnStoredData = storedData[column.Index];
      // The width is updated only when the header at that index still matches, so a stale layout
      // is not overwritten with another column's width.
      if (column.HeaderText == columnStoredData.headerText)
      {
        columnStoredData.width = column.Width;
      }
    }

    /// <summary>
    /// Applies the saved column widths to a DataGridView.
    /// </summary>
    /// <param name="columns">The columns to which the widths will be applied to.</param>
    /// <exception cref="ArgumentNullException"><paramref name="columns"/> is null.</exception>
    public void Restore(DataGridViewColumnCollection columns)
    {
      if (columns == null)
      {
        throw new ArgumentNullException("columns");
      }

      if (columns.Count <= 0)
      {
        return;
      }

      if (storedData != null)
      {
        // Whether the stored data contains the same number of columns with the same order where
        // the corresponding items of them have the same headers.
        if (
          storedData.Select(p => p.headerText).SequenceEqual(
            columns.OfType<DataGridViewColumn>().Select(p => p.HeaderText)
          )
        )
        {
          // ColumnInfo enumerator.
          IEnumerator<ColumnInfo> nativeEnumerator = storedData.GetEnumerator();
          // IEnumerator doesn't implement IDisposable, so it does not support closing the enumerator.
          IEnumerator externalEnumerator = columns.GetEnumerator();
          // Both sequences have the same length here because SequenceEqual passed, so the two
          // enumerators advance in step.
          while (nativeEnumerator.MoveNext() && externalEnumerator.MoveNext())
          {
            var externalObject = externalEnumerator.Current as DataGridViewColumn;
            int wantedWidth = nativeEnumerator.Current.width;
            // Width is set only when it differs, so columns already at the wanted width are left
            // untouched.
            if (externalObject.Width != wantedWidth)
            {
              externalObject.Width = wantedWidth;
            }
          }

          return;
        } // if SequenceEquals
      } // if original data exists
      // The stored layout does not match these columns, so the current widths replace it and
      // become the layout later calls restore or update.
      Save(columns);
    } // Restore(DataGridViewColumnCollection)
  } // DataGridViewColumnWidthMaintainer
}
