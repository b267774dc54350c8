/*
 * Wraps tag objects from the tag extractor's COM interop behind IAutoCadAsset, so callers can read
 * and write tags without touching the interop types. AutoCadAsset forwards to an IIcTagObject: tag
 * value, tag type, coordinates, named properties and zoom. It reads the layer through a property
 * whose name is given at construction. AutoCadObject wraps the narrower IIcTag and exposes only
 * the tag value and type; its other members return null or false, or throw. Both release their COM
 * object when disposed.
 */
using System;

namespace FenveTor.AssetManagement.UI.AutoCadTagSync
{
    /// <summary>
    /// AutoCAD asset representation
    /// </summary>
    internal class AutoCadAsset : IAutoCadAsset, IDisposable
    {
        private readonly FenveTor.InnoCielo.Interop.ICTagExtractor.IIcTagObject theObject;
        private readonly string layerPropertyName;

        /// <summary>
        /// Gets or sets value indicating whether the object has been disposed.
        /// </summary>
        private bool Disposed { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="AutoCadAsset"/> class.
        /// </summary>
        /// <param name="asset">AutoCAD asset.</param>
        /// <param name="layerPropertyName">Layer property name, method tries to extract AutoCAD asset's layer with the specified name.</param>
        public AutoCadAsset(FenveTor.InnoCielo.Interop.ICTagExtractor.IIcTagObject asset, string layerPropertyName = null)
        {
            // Rejecting null here lets every member below dereference the wrapped object without
            // checking it.
            if (asset == null)
            {
                throw new ArgumentNullException("tag");
            }

            this.theObject = asset;
            // May be null or empty; Layer then returns null without querying the wrapped object.
            this.layerPropertyName = layerPropertyName;
        }

        void IDisposable.Dispose()
        {
            this.Dispose(true);

            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            if (!this.Disposed)
            {
                // disposing is true only on the explicit Dispose path. The IsCOMObject test skips
                // plain managed implementations, for which ReleaseComObject would throw
                // ArgumentException.
                if (disposing && this.theObject.GetType().IsCOMObject)
                {
                    // ReleaseComObject returns the remaining reference count of the runtime
                    // callable wrapper, so the loop runs until the count reaches zero. For
                    // example, returns of 2, 1 and 0 take three calls.
                    while (System.Runtime.InteropServices.Marshal.ReleaseComObject(this.theObject) > 0)
                    {
                        // this block intentionally left empty, required number of release cycles has been reached
                    }
                }

                // Set even when nothing was released, so a second Dispose does nothing.
                this.Disposed = true;
            }
        }

        string IAutoCadAsset.TagValue
        {
            get { return this.theObject.Tag; }
            set { this.theObject.Tag = value; }
        }

        string IAutoCadAsset.TagType
        {
            get { return this.theObject.TagType; }
        }

        string IAutoCadAsset.X
        {
            get { return this.theObject.CoordinateX; }
        }

        string IAutoCadAsset.Y
        {
            get { return this.theObject.CoordinateY; }
        }

        string IAutoCadAsset.Layer
        {
            get
            {
                // The layer is just the value of the configured property. A value that is not a
                // string becomes null through the as cast.
                if (!string.IsNullOrEmpty(this.layerPropertyName))
                {
                    return (((IAutoCadAsset) this).TryGetPropertyValue(layerPropertyName) as string);
                }

                return null;
            }
        }

        bool IAutoCadAsset.IsPropertyExist(string name)
        {
            return this.theObject.get_IsPropertyExist(name);
        }

        bool IAutoCadAsset.CanModifyDrawing
        {
            get { return this.theObject.CanModifyDrawing; }
        }

        object IAutoCadAsset.this[string name]
        {
            get { throw new NotImplementedException(); }
            set { throw new NotImplementedException(); }
        }

        object IAutoCadAsset.TryGetPropertyValue(string name)
        {
            return this.theObject.GetPropertyValue(name);
        }

        bool IAutoCadAsset.TrySetPropertyValue(string name, object value)
        {
            // A read-only drawing yields false and no write is attempted. Otherwise the method
            // returns true once SetPropertyValue returns, and exceptions from the interop call
            // propagate.
            if (this.theObject.CanModifyDrawing == false)
            {
                return false;
            }

            this.theObject.SetPropertyValue(name, value);
            return true;
        }

        void IAutoCadAsset.Zoom()
        {
            this.theObject.Zoom();
        }
    }

    /// <summary>
    /// AutoCAD object or AutoCAD asset representation
    /// </summary>
    internal class AutoCadObject : IAutoCadAsset, IDisposable
    {
        private readonly FenveTor.InnoCielo.Interop.ICTagExtractor.IIcTag theObject;

        /// <summary>
        /// Gets or sets value indicating whether the object has been disposed.
        /// </summary>
        private bool Disposed { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="AutoCadObject"/> class.
        /// </summary>
        /// <param name="tag">AutoCAD tag or asset.</param>
        public AutoCadObject(FenveTor.InnoCielo.Interop.ICTagExtractor.IIcTag tag)
        {
            if (tag == null)
            {
                throw new ArgumentNullException("tag");
            }

            this.theObject = tag;
        }

        void IDisposable.Dispose()
        {
            this.Dispose(true);

            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            if (!this.Disposed)
            {
                // Same release rule as in AutoCadAsset: only a COM-backed tag is released, and
                // only once, because of the Disposed flag.
                if (disposing && this.theObject.GetType().IsCOMObject)
                {
                    while (System.Runtime.InteropServices.Marshal.ReleaseComObject(this.theObject) > 0)
                    {
                        // this block intentionally left empty, required number of release cycles has been reached
                    }
                }

                this.Disposed = true;
            }
        }

        string IAutoCadAsset.TagValue
        {
            get { return this.theObject.Tag; }
            set { throw new NotImplementedException(); }
        }

        string IAutoCadAsset.TagType
        {
            get { return this.theObject.TagType; }
        }

        string IAutoCadAsset.X
        {
            get { throw new NotImplementedException(); }
        }

        string IAutoCadAsset.Y
        {
            get { throw new NotImplementedException(); }
        }

        string IAutoCadAsset.Layer
        {
            get
            {
                // The wrapped tag has no property access, so no layer can be read.
                return null;
            }
        }

        bool IAutoCadAsset.IsPropertyExist(string name)
        {
            return false;
        }

        /// <summary>
        /// Reporting false makes callers that check this flag treat the object as read-only.
        /// </summary>
        bool IAutoCadAsset.CanModifyDrawing
        {
            get { return false; }
        }

        object IAutoCadAsset.this[string name]
        {
            get { throw new NotImplementedException(); }
            set { throw new NotImplementedException(); }
        }

        object IAutoCadAsset.TryGetPropertyValue(string name)
        {
            return null;
        }

        bool IAutoCadAsset.TrySetPropertyValue(string name, object value)
        {
            // Always false, since the wrapped tag offers no way to write properties.
            return false;
        }

        void IAutoCadAsset.Zoom()
        {
           throw new NotImplementedException();
        }
    }
}
