// Stand-in for the host's property-storage interop enum (not the real product): only the member
// that 011_ICRevitUtils uses.
namespace FenveTor.InnoCielo.Interop.BCPropStorage
{
    public enum bcpsPropertyDirection
    {
        bcpsLinkVersionAndThumbnailToWorkpathOnly
    }
}
