// Stand-in for the CAD tag extractor (not the real product): its result codes. The parts spell them
// three ways; each spelling of one code is an alias of one value.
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

    ictResNone = -2,
    ictSuccess = ictResult_Ok,
    ictGenericError = ictResult_GenericError,
    ictNoAccessLibrary = ictResult_NoAccessLibrary,
    ictFileNotOpened = ictResult_FileNotOpened,
    ictCannotOpenFile = ictResult_CannotOpenFile,
    ictDocVerNotSupported = ictResult_DocVerNotSupported,
    ictNotAmDocument = ictResult_NotAMdocument,
    ictObjNotFound = ictResult_ObjNotFound,
    ictSaveLogError = ictResult_SaveLogError,
    ictEmptyLog = ictResult_EmptyLog,
    ictNoAssetSet = ictResult_NoAssetSet,
    ictCheckLicenseError = ictResult_CheckLicenseError,
    ictInvalidLicense = ictResult_InvalidLicense,
    ictInvalidPatchArea = ictResult_InvalidPatchArea,
    ictPatchAreaIsExpired = ictResult_PatchAreaIsExpired,

    ictrsOK = ictResult_Ok,
    ictrsWrongParameter = -3,
  }
}
