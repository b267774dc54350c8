/*
 * Tests the common asset-management helpers: the Excel report writer, the INI and registry
 * settings readers, the audit trail writer and the exception message builder. Each test builds its
 * own input, such as a DataTable, a TestVault with or without an INI file, or a per-user registry
 * key, and checks what the helper writes or returns. The Excel tests point the process-wide
 * FENVETOR_EXCEL_DIR variable at a fresh temporary path before each call to ExcelReporter.Send.
 * The INI tests call ResetIsWelvarelApwf before anything else, so that each test starts from the
 * same state.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using ClosedXML.Excel;
using FenveTor.AssetManagement.Common;
using FenveTor.InnoCielo.Meridian;
using Microsoft.Win32;
using Xunit;

namespace FenveTor.Tests
{
  /// <summary>
  /// Tests in one xUnit collection never run in parallel, which matters here because
  /// FENVETOR_EXCEL_DIR is shared by the whole process.
  /// </summary>
  [Collection("Excel")]
  public class ExcelReporterTests
  {
    /// <summary>
    /// Only builds a random path under the temp folder and does not create it, so the workbook
    /// found there later must have been written by Send.
    /// </summary>
    static string NewReportFolder()
    {
      var dir = Path.Combine(Path.GetTempPath(), "FenveTor.Tests", Path.GetRandomFileName());
      Environment.SetEnvironmentVariable("FENVETOR_EXCEL_DIR", dir);
      return dir;
    }

    [Fact]
    public void Send_WritesTitleHeadersAndRows()
    {
      var dir = NewReportFolder();
      var table = new DataTable();
      table.Columns.Add("Tag", typeof(string));
      table.Columns.Add("Count", typeof(int));
      // "00123" has leading zeros that a numeric cell would drop, so the test checks that the cell
      // keeps them as a string and uses the "@" text format.
      table.Rows.Add("00123", 4);
      table.Rows.Add("P-101", 7);

      ExcelReporter.Send(table, "Tags of P-101.dwg");

      // Single fails if Send wrote no workbook or more than one into this test's own folder.
      using (var book = new XLWorkbook(Directory.GetFiles(dir, "*.xlsx").Single()))
      {
        var sheet = book.Worksheet(1);
        // Expected layout: the title in A1, the bold headers in row 2 and the data from row 3, so
        // the second row ("P-101", 7) is row 4 with its count in column 2.
        Assert.Equal("Tags of P-101.dwg", sheet.Cell(1, 1).GetString());
        Assert.Equal("Tag", sheet.Cell(2, 1).GetString());
        Assert.True(sheet.Cell(2, 2).Style.Font.Bold);
        Assert.Equal("00123", sheet.Cell(3, 1).GetString());
        Assert.Equal("@", sheet.Cell(3, 1).Style.NumberFormat.Format);
        Assert.Equal(7, sheet.Cell(4, 2).GetValue<int>());
      }
    }

    [Fact]
    public void Send_FailsWithReporterException_OnNoTableOrNoExcel()
    {
      NewReportFolder();
      // A table without columns and a null table both surface as ExcelReporterException, with the
      // underlying error kept as InnerException; for null that error is ArgumentNullException.
      var noColumns = Assert.Throws<ExcelReporterException>(() => ExcelReporter.Send(new DataTable(), "Empty"));
      Assert.NotNull(noColumns.InnerException);
      Assert.IsType<ArgumentNullException>(Assert.Throws<ExcelReporterException>(() => ExcelReporter.Send(null, "None")).InnerException);

      // GetTempFileName creates an empty file, so the report path names a file rather than a
      // folder, and the test expects Send to fail with the message about starting Excel.
      var notAFolder = Path.GetTempFileName();
      Environment.SetEnvironmentVariable("FENVETOR_EXCEL_DIR", notAFolder);
      var table = new DataTable();
      table.Columns.Add("Tag");
      var ex = Assert.Throws<ExcelReporterException>(() => ExcelReporter.Send(table, "No Excel"));
      Assert.Equal("Cannot start Excel. Check that Excel is installed.", ex.Message);
    }
  }

  public class IniSettingsHelperTests
  {
    [Fact]
    public void ReadsAmmCustomSwitchesFromTheVaultIniFile()
    {
      // [General] says N, while [AMMCUSTOM] says y under a lower-case key with spaces around the
      // value. Only the [AMMCUSTOM] line can make GetDisableRetiredObjects true, so the reader
      // finds that key regardless of case and trims the value.
      var repository = TestVault.Create(v => v.Files.Add(new VaultFile
      {
        Name = "AmApp.INI",
        Content = "[General]\nDisableRetiredObjects=N\n[AMMCUSTOM]\ndisableretiredobjects = y \nTagsInProjects=1\nForceEnableFiltering=1\nAssetManagementUseAdditionalFiltering=0\n"
      }));
      IniSettingsHelper.ResetIsWelvarelApwf();

      Assert.True(IniSettingsHelper.GetDisableRetiredObjects(repository));
      Assert.True(IniSettingsHelper.IsWelvarelApwf(repository));
      // IsForceEnableFiltering and UserCanModifyAdditionalFiltering take no repository, so they
      // answer from settings read by the earlier calls, and this order matters. With
      // ForceEnableFiltering=1, the user may not change the filtering.
      Assert.True(IniSettingsHelper.IsForceEnableFiltering());
      // The INI value 0 wins over the default of true that is passed in.
      Assert.False(IniSettingsHelper.GetUseAdditionalFiltering(repository, true));
      Assert.False(IniSettingsHelper.UserCanModifyAdditionalFiltering());
    }

    [Fact]
    public void MissingIniFileGivesTheDefaults()
    {
      var repository = TestVault.Create();
      IniSettingsHelper.ResetIsWelvarelApwf();

      Assert.False(IniSettingsHelper.GetDisableRetiredObjects(repository));
      Assert.False(IniSettingsHelper.IsWelvarelApwf(repository));
      // The following call takes no repository, so it relies on this load: with no INI file, the
      // user may change the filtering.
      IniSettingsHelper.GetIniSettings(repository);
      Assert.True(IniSettingsHelper.UserCanModifyAdditionalFiltering());
    }
  }

  public class RegistryHelperTests
  {
    [Fact]
    public void ReadsAndWritesThePerUserClientSettings()
    {
      const string settingsPath = @"Software\Teldavio\AutoManager Meridian\CurrentVersion\Client\Settings";
      // Passing false makes a missing key no error, so the test starts with no settings key: the
      // value reads as null and the filtering as false.
      Registry.CurrentUser.DeleteSubKeyTree(settingsPath, false);
      Assert.Null(RegistryHelper.GetAmmClientUserSettingValue("AssetManagementUseAdditionalFiltering"));
      Assert.False(RegistryHelper.GetUseAdditionalFilteringValue());

      // The key is created and its handle released before the value 1 is written, which
      // GetUseAdditionalFilteringValue then reads as true.
      Registry.CurrentUser.CreateSubKey(settingsPath).Dispose();
      RegistryHelper.SetAmmClientUserSettingValue("AssetManagementUseAdditionalFiltering", 1);

      Assert.True(RegistryHelper.GetUseAdditionalFilteringValue());
    }
  }

  public class AuditTrailerTests
  {
    [Fact]
    public void WritesCreateAndRemoveReferenceRecords()
    {
      var repository = TestVault.Create();
      var document = repository.GetDocument("D1");

      // The trailer is disposed before repository.Save, and the vault is reloaded from its path,
      // so the assertions see only what reached the saved file.
      using (IDisposable trailer = new AuditTrailer(repository))
      {
        ((AuditTrailer)trailer).AddLinkAuditRecord(document, "Tag Reference", "D2", "R1");
        ((AuditTrailer)trailer).AddUnlinkAuditRecord(document, "D2", "R1");
      }
      repository.Save();

      var records = Vault.Load(repository.Path()).AuditTrail;
      // Each Add call gives one record, in call order.
      Assert.Equal(new[] { "AMM Create Reference", "AMM Remove Reference" }, records.Select(r => r.Action));
      Assert.Equal(new[] { "D1", "P-101.dwg", @"\Plant\P-101.dwg", "D2", "Tag Reference", "R1" },
        new[] { records[0].ObjectId, records[0].ObjectName, records[0].ObjectPath, records[0].Arg1, records[0].Arg2, records[0].Arg3 });
      // The unlink record shifts the arguments: the reference id moves from Arg3 to Arg2, and Arg3
      // stays null.
      Assert.Equal(new[] { "D2", "R1", null }, new[] { records[1].Arg1, records[1].Arg2, records[1].Arg3 });
    }
  }

  public class ExceptionMessageBuilderTests
  {
    [Fact]
    public void JoinsLeadChainAndSuffix()
    {
      var ex = new InvalidOperationException("outer", new ArgumentException("inner"));

      // Expected result: the lead, each message of the exception chain from outer to inner on its
      // own line, a blank line, then the suffix. The one-argument overload drops both lead and
      // suffix and starts with a newline.
      Assert.Equal("Lead" + Environment.NewLine + "outer" + Environment.NewLine + "inner" + Environment.NewLine + Environment.NewLine + "Note",
        ExceptionMessageBuilder.GetMessageWithInner("Lead", "Note", ex));
      Assert.Equal(Environment.NewLine + "outer" + Environment.NewLine + "inner", ExceptionMessageBuilder.GetMessageWithInner(ex));
    }
  }
}
