// Stand-in for the CAD tag extractor (not the real product): its result codes.
namespace FenveTor.InnoCielo.Interop.ICTagExtractor
{
  public enum ictResultCode
  {
    ictResult_GenericError = -1,
    ictResult_Ok = 0,
    ictResult_NoAccessLibrary,
    ictResult_FileNotOpened,
    ictResult_CannotOpenFile,
    ictResult_DocVerNotSupported,
    ictResult_NotAMdocument,
    ictResult_ObjNotFound,
    ictResult_ObjDataNotFound,
    ictResult_SaveLogError,
    ictResult_EmptyLog,
    ictResult_NoAssetSet,
    ictResult_CheckLicenseError,
    ictResult_InvalidLicense,
    ictResult_InvalidPatchArea,
    ictResult_PatchAreaIsExpired,
  }
}
