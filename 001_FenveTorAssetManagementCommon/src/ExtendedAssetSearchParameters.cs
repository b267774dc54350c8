using System;
using System.Collections.Generic;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.AssetManagement.Common
{
    /// <summary>
    /// Adds name, description and indication filters to the base search; it owns the property
    /// definitions and document types and disposes them.
    /// </summary>
    public class ExtendedAssetSearchParameters : AssetSearchParameters
    {
        /// <summary>
        /// Specifies the tag name to be used for search.
        /// </summary>
        public string ObjectName { get; set; }

        /// <summary>
        /// Specifies description to be used for search.
        /// </summary>
        /// <wxsldoc>
        /// <summary>
        /// Specifies description to be used for search.
        /// </summary>
        /// </wxsldoc>
        public string ObjectDescription { get; set; }

        /// <summary>
        /// Specifies indication to be used for search.
        /// </summary>
        /// <wxsldoc>
        /// <summary>
        /// Specifies indication to be used for search.
        /// </summary>
        /// </wxsldoc>
        public string ObjectIndication { get; set; }

        /// <summary>
        /// Specifies the property definition for searching in a name property.
        /// </summary>
        public BCPropertyDef NamePropertyDefinition { get; set; }

        /// <summary>
        /// Specifies the property definition for searching in a description property.
        /// </summary>
        public BCPropertyDef DescriptionPropertyDefinition { get; set; }

        /// <summary>
        /// Specifies the property definition for searching in a indication property.
        /// </summary>
        public BCPropertyDef ObjectIndicationPropertyDefinition { get; set; }

        /// <summary>
        /// Specifies list of document types.
        /// </summary>
        public List<BCDocumentType> DocumentType { get; set; }

        /// <summary>
        /// Set to true if all text properties of object need be searched.
        /// </summary>
        public bool SearchAllTextProperties { get; set; }

        #region IDisposable Members

        /// <summary>
        /// Each definition is disposed once and set to null, so a second Dispose call finds nothing
        /// left to release.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (!disposed)
            {
                if (disposing)
                {
                    if (NamePropertyDefinition is not null)
                    {
                        NamePropertyDefinition.Dispose();
                        NamePropertyDefinition = null;
                    }
                    if (DescriptionPropertyDefinition is not null)
                    {
                        DescriptionPropertyDefinition.Dispose();
                        DescriptionPropertyDefinition = null;
                    }
                    if (ObjectIndicationPropertyDefinition is not null)
                    {
                        ObjectIndicationPropertyDefinition.Dispose();
                        ObjectIndicationPropertyDefinition = null;
                    }
                    if (DocumentType is not null)
                    {
                        foreach (var item in DocumentType)
                        {
                            if (item is not null)
                            {
                                item.Dispose();
                            }
                        }
                        // The list is cleared after disposing its items, so the emptied list can
                        // no longer hand them out; null entries are skipped.
                        DocumentType.Clear();
                    }
                }
            }
            // The base call runs on every path, including repeat calls and finalizer calls.
            base.Dispose(disposing);
        }

        #endregion
    }
}
