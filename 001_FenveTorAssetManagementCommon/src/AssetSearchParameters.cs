/*
 * Holds the inputs of an asset search (an incoming flag, a document reference type and a
 * collection of property definitions) and releases the latter two through the dispose pattern. The
 * finalizer and the explicit Dispose both call Dispose(bool), but only the explicit call disposes
 * the held objects.
 */
using FenveTor.InnoCielo.Meridian.Server;
using System;

namespace FenveTor.AssetManagement.Common
{
    public class AssetSearchParameters : IDisposable
    {
        #region Constructor

        public AssetSearchParameters()
        {
            disposed = false;
        }

        ~AssetSearchParameters()
        {
            Dispose(false);
        }

        #endregion

        #region Properties

        protected bool disposed { get; private set; }

        #endregion

        #region Siblings

        #region Public Siblings

        /// <summary>
        /// Explicit interface implementation, so callers reach it only through an IDisposable
        /// reference or a using block.
        /// </summary>
        void IDisposable.Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            // The flag makes repeated calls do nothing.
            if (!disposed)
            {
                if (disposing)
                {
                    if (DocumentReferenceType != null)
                    {
                        DocumentReferenceType.Dispose();
                        DocumentReferenceType = null;
                    }
                    if (Properties != null)
                    {
                        Properties.Dispose();
                        Properties = null;
                    }
                }
                disposed = true;
            }
        }

        #endregion
        #endregion

        public bool IsIncoming { get; set; }

        public BCDocRefType DocumentReferenceType { get; set; }

        public BCCollectionBase<BCPropertyDef> Properties { get; set; }
    }
}
