/*
 * Implements part of IIcAcadAssets by forwarding hotspot updates to AssetDialogModule and reading
 * the assets collection and modify flag from fields of the class.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using FenveTor.AssetManagement.Models;
using FenveTor.InnoCielo.Interop.ICTagExtractor;

namespace AMStationEx
{
    public partial class CAssetsRoot : IIcAcadAssets
    {
        public virtual ictResultCode UpdateHotspots()
        {
            AssetDialogModule.AmCMD_UpdateHotspots();
            // Reports ictrsOK unconditionally, since no result from the command is checked.
            return ictResultCode.ictrsOK;
            
        }
        public virtual IIcAssetsCollection get_AssetsCollection(ref ictResultCode ResCode)
        {
            // A null collection yields ictrsWrongParameter but null is still returned, so callers
            // must check ResCode.
            ResCode = ((m_pAssetsCollection == null) ? (ictResultCode.ictrsWrongParameter) : (ictResultCode.ictrsOK));
            return m_pAssetsCollection;
        }
        public virtual bool CanModifyDrawing
        {
            // Marshals the flag as a one-byte boolean.
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return m_fCanModify;
            }
        }
    }
}
