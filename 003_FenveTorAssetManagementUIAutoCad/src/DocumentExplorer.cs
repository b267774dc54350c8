/*
 * Wraps an IIcAcadAssets interop object behind IDocumentExplorer. The constructors validate and
 * store it together with an optional layer property name. The interface members pass
 * drawing-modification checks and hotspot updates through to it, and GetAssetCollection wraps its
 * asset collection in a StandaloneAutoCadAssetCollection. Disposal releases the wrapped object
 * only when it is a COM object. The nested FakeAcadAssets and FakeAssetsCollection implement the
 * same interop interfaces in managed code, serving a fixed list of four tags and reporting that
 * the drawing cannot be modified.
 */
using FenveTor.AssetManagement.Common;
using FenveTor.InnoCielo.Interop.ICTagExtractor;
using System;
using System.Collections;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace FenveTor.AssetManagement.UI.AutoCadTagSync
{
    public class DocumentExplorer : IDocumentExplorer, IDisposable
    {
        /// <summary>
        /// Set once in a constructor and never null afterwards, because both constructors reject
        /// null.
        /// </summary>
        private readonly IIcAcadAssets theObject;
        /// <summary>
        /// Optional; stays null when the caller omits it and is handed unchanged to each collection
        /// wrapper that is created.
        /// </summary>
        private readonly string layerPropertyName;

        /// <summary>
        /// Makes a second Dispose call do nothing, so the COM object is released at most once.
        /// </summary>
        private bool Disposed { get; set; }

        public DocumentExplorer(IIcAcadAssets theAcadAssets, string layerPropertyName = null)
        {
            if (theAcadAssets == null)
            {
                throw new ArgumentNullException(nameof(theAcadAssets));
            }

            this.theObject = theAcadAssets;
            this.layerPropertyName = layerPropertyName;
        }

        /// <summary>
        /// Accepts a loosely typed object, such as a late-bound COM reference, and checks at run
        /// time that it implements IIcAcadAssets; null gives ArgumentNullException and any other
        /// type gives ArgumentException.
        /// </summary>
        public DocumentExplorer(object theAcadAssets, string layerPropertyName = null)
        {
            if (theAcadAssets == null)
            {
                throw new ArgumentNullException(nameof(theAcadAssets));
            }

            if (!(theAcadAssets is IIcAcadAssets))
            {
                throw new ArgumentException(@"Object is not expose required interface", nameof(theAcadAssets));
            }

            this.theObject = (IIcAcadAssets)theAcadAssets;
            this.layerPropertyName = layerPropertyName;
        }

        void IDisposable.Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            if (!Disposed)
            {
                // Only COM objects are released; a managed implementation such as FakeAcadAssets is
                // left alone because ReleaseComObject throws on non-COM objects.
                if (disposing && this.theObject.GetType().IsCOMObject)
                {
                    // ReleaseComObject returns the remaining reference count of the runtime
                    // callable wrapper, so looping until it reaches zero drops every reference
                    // held in this process, not just one.
                    while (Marshal.ReleaseComObject(this.theObject) > 0)
                    {
                    }
                }

                Disposed = true;
            }
        }

        bool IDocumentExplorer.CanModifyDrawing
        {
            get
            {
                return theObject.CanModifyDrawing;
            }
        }

        IAutoCadAssetCollection IDocumentExplorer.GetAssetCollection()
        {
            try
            {
                // The result code is a by-ref argument required by the interop signature; only an
                // exception counts as failure here.
                ictResultCode response = ictResultCode.ictResNone;
                return new StandaloneAutoCadAssetCollection(theObject.get_AssetsCollection(ref response), layerPropertyName);
            }
            catch (Exception exception)
            {
                // Any failure, including one thrown while constructing the wrapper, is rethrown
                // with a localized message and the original exception as the inner exception.
                throw new AssetManagementException(AssetManagement_UI_AutoCadTagSync.DocumentExplorerWithIcTagExtractor_ErrorMessage_CannotLoadTagCollection, exception);
            }
        }

        void IDocumentExplorer.UpdateHotspots()
        {
            // The call is passed straight through; the result code it returns is not handed back
            // to callers.
            theObject.UpdateHotspots();
        }

        public class FakeAssetsCollection : IIcAssetsCollection, IEnumerable
        {
            /// <summary>
            /// Holds its tag text, type and coordinates as plain strings; it reports that the
            /// drawing cannot be modified, has no properties, and its Zoom does nothing.
            /// </summary>
            private struct FakeAsset : IIcTagObject
            {
                public string tagValue;
                public string tagType;
                public string x;
                public string y;

                string IIcTagObject.Tag
                {
                    get
                    {
                        return tagValue;
                    }
                    set
                    {
                        throw new NotImplementedException();
                    }
                }

                string IIcTagObject.TagType
                {
                    get
                    {
                        return this.tagType;
                    }
                }

                bool IIcTagObject.CanModifyDrawing
                {
                    get
                    {
                        return false;
                    }
                }

                string IIcTagObject.CoordinateX
                {
                    get
                    {
                        return this.x;
                    }
                }

                string IIcTagObject.CoordinateY
                {
                    get
                    {
                        return this.y;
                    }
                }

                bool IIcTagObject.get_IsPropertyExist(string name)
                {
                    return false;
                }

                object IIcTagObject.GetPropertyValue(string Name)
                {
                    throw new NotImplementedException();
                }

                void IIcTagObject.SetPropertyValue(string Name, object value)
                {
                    throw new NotImplementedException();
                }

                void IIcTagObject.Zoom()
                {
                }
            }

            /// <summary>
            /// Filled in the constructor with four entries, so Count is 4 for every new instance.
            /// </summary>
            private List<FakeAsset> objects = new List<FakeAsset>();

            public FakeAssetsCollection()
            {
                objects.Add(new FakeAsset { tagValue = "TestTag0001", tagType = "Equipment.Z", x = "A", y = "1" });
                objects.Add(new FakeAsset { tagValue = "TestTag0002", tagType = "Equipment.P", x = "B", y = "2" });
                objects.Add(new FakeAsset { tagValue = "TestTag0003", tagType = "Valve", x = "C", y = "3" });
                objects.Add(new FakeAsset { tagValue = "TestTag0004", tagType = "Line", x = "D", y = "4" });
            }

            IEnumerator IEnumerable.GetEnumerator()
            {
                throw new NotImplementedException();
            }

            IEnumerator IIcAssetsCollection.GetEnumerator()
            {
                throw new NotImplementedException();
            }

            bool IIcAssetsCollection.CanModifyDrawing
            {
                get
                {
                    return false;
                }
            }

            int IIcAssetsCollection.Count
            {
                get
                {
                    return objects.Count;
                }
            }

            int IIcAssetsCollection.LowBound
            {
                get
                {
                    return 0;
                }
            }

            /// <summary>
            /// Indexes the list directly from zero, matching LowBound 0. Valid indices run from 0
            /// to Count - 1: index 2 yields TestTag0003 of type Valve at C/3, and index 4 throws
            /// ArgumentOutOfRangeException. Each read boxes a copy of the struct.
            /// </summary>
            IIcTagObject IIcAssetsCollection.this[int index]
            {
                get
                {
                    return objects[index];
                }
            }
        }

        public class FakeAcadAssets : IIcAcadAssets
        {
            /// <summary>
            /// Always false, in line with the collection and tag objects it hands out.
            /// </summary>
            bool IIcAcadAssets.CanModifyDrawing => false;

            /// <summary>
            /// Leaves ResCode untouched and builds a new collection on every call, so callers get
            /// independent instances with the same four entries.
            /// </summary>
            IIcAssetsCollection IIcAcadAssets.get_AssetsCollection(ref ictResultCode ResCode)
            {
                return new FakeAssetsCollection();
            }

            ictResultCode IIcAcadAssets.UpdateHotspots()
            {
                // Success is returned for a hotspot update that does nothing.
                return ictResultCode.ictSuccess;
            }
        }
    }
}
