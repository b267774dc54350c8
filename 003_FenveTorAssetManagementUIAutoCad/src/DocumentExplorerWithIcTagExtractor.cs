/*
 * Opens a drawing through the IcTagExtractor COM component and passes the opened object to the
 * DocumentExplorer base class. The static factory runs as a base-constructor argument, so any
 * failure stops construction. A failed open releases the COM object, then surfaces as an
 * AssetManagementException whose inner exception carries the message for the specific result code.
 */
using System;
using System.Runtime.InteropServices;

using FenveTor.AssetManagement.Common;
using FenveTor.InnoCielo.Interop.ICTagExtractor;

using ICElements = FenveTor.InnoCielo.Interop.ICTagExtractor.IIcAcadAssets;

namespace FenveTor.AssetManagement.UI.AutoCadTagSync
{
  public class DocumentExplorerWithIcTagExtractor : DocumentExplorer
  {
    public DocumentExplorerWithIcTagExtractor(string filePath)
      : base(InstantiateTheObject(filePath), null)
    {
      // Nothing to do.
    }

    private static ICElements InstantiateTheObject(string filePath)
    {
      // This check sits outside the try blocks, so a null or empty path surfaces as a plain
      // ArgumentException and is not wrapped.
      if (string.IsNullOrEmpty(filePath))
      {
        throw new ArgumentException("filePath");
      }

      try
      {
        var icTagExtractorObject = new IcTagExtractorClass();
        try
        {
          // Open reports failure through its result code, not an exception, so any value other
          // than ictSuccess is turned into one here; for example ictCannotOpenFile becomes an
          // AssetManagementException with the CannotOpenFile message.
          var processingResult = icTagExtractorObject.Open(filePath);
          if (processingResult != ictResultCode.ictSuccess)
          {
            throw new AssetManagementException(ICTagExractorResultCodeToMessage(processingResult));
          }

          return icTagExtractorObject;
        }
        catch
        {
          // Releases the runtime callable wrapper until its reference count reaches zero, so a
          // failed open keeps no COM reference before the exception is rethrown.
          while (Marshal.IsComObject(icTagExtractorObject) && Marshal.ReleaseComObject(icTagExtractorObject) > 0)
          {
          }

          throw;
        }
      }
      catch (Exception ex)
      {
        // Every failure inside the outer try is wrapped here, including the result-code exception
        // thrown above, so callers see one CannotLoadIcTagExtractor message with the specific
        // cause kept as the inner exception.
        throw new AssetManagementException(
          AssetManagement_UI_AutoCadTagSync.DocumentExplorerWithIcTagExtractor_ErrorMessage_CannotLoadIcTagExtractor, ex);
      }
    }

    /// <summary>
    /// Maps a result code to its message string. ictSuccess is listed even though the only call
    /// site passes a non-success code, and any unlisted code falls through to the unknown-error
    /// message.
    /// </summary>
    private static string ICTagExractorResultCodeToMessage(ictResultCode code)
    {
      switch (code)
      {
        case ictResultCode.ictGenericError:
          return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_GenericError;
        case ictResultCode.ictSuccess:
          return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_Ok;
        case ictResultCode.ictNoAccessLibrary:
          return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_NoAccessLibrary;
        case ictResultCode.ictFileNotOpened:
          return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_FileNotOpened;
        case ictResultCode.ictCannotOpenFile:
          return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_CannotOpenFile;
        case ictResultCode.ictDocVerNotSupported:
          return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_DocVerNotSupported;
        case ictResultCode.ictNotAmDocument:
          return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_NotAmDocument;
        case ictResultCode.ictObjNotFound:
          return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_ObjNotFound;
        case ictResultCode.ictSaveLogError:
          return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_SaveLogError;
        case ictResultCode.ictEmptyLog:
          return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_EmptyLog;
        case ictResultCode.ictNoAssetSet:
          return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_NoAssetSet;
        case ictResultCode.ictCheckLicenseError:
          return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_CheckLicenseError;
        case ictResultCode.ictInvalidLicense:
          return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_InvalidLicense;
        case ictResultCode.ictInvalidPatchArea:
          return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_InvalidPatchArea;
        case ictResultCode.ictPatchAreaIsExpired:
          return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_PatchAreaIsExpired;
      }

      return AssetManagement_UI_AutoCadTagSync.IcTagExtractor_ResultMsg_UnknownError;
    }
  }
}
