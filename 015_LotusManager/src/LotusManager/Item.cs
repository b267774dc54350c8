/*
 * Holds a parsed MIME message and the items taken from it for import, along with the property keys
 * used for messages and their type tags. An EmailMessage owns a list of EmailItem, and each item
 * wraps one MIME entity together with its target path and document type. Each item's flags are
 * fixed in its constructor from those inputs, while DocID, Properties and Arguments start empty or
 * null and are filled in later by callers. EmailMessageProperties pairs each key string with an
 * AmPropertyType attribute that records its property type.
 */
using System;
using System.Collections.Generic;
using EDM = FenveTor.InnoCielo.Interop.AMOm;

namespace LotusManager
{
    class NoCaseStringsEqualityComparer : IEqualityComparer<string>
    {
        public bool Equals(string s1, string s2)
        {
            // string.Compare with ignoreCase set to true returns 0 for "Subject" and "SUBJECT", so
            // those count as equal, and two nulls also compare as 0.
            if (0 != string.Compare(s1, s2, true))
                return false;
            return true;
        }

        public int GetHashCode(string s)
        {
            // Returns the comparer object's own hash rather than one computed from s, so every key
            // shares the same hash code and the dictionary tells keys apart by Equals alone, which
            // keeps keys that differ only in case consistent with Equals.
            return base.GetHashCode();
        }
    }

    public class EmailMessage
    {
        public EmailMessage(LumiSoft.Net.Mime.Mime mainEntity, EmailStorageFormat storageFormat)
        {
            Items = new List<EmailItem>();
            MainEntity = mainEntity;
            StorageFormat = storageFormat;
        }

        public LumiSoft.Net.Mime.Mime MainEntity { get; private set; }

        public EmailStorageFormat StorageFormat { get; private set; }

        public List<EmailItem> Items { get; private set; }
    }

    public class EmailItem
    {
        public EmailItem(LumiSoft.Net.Mime.MimeEntity entity, string pathName, string docTypeName)
        {
            Entity = entity;
            PathName = pathName;
            DocTypeName = docTypeName;
            // An item is valid only when it has an entity, a path and a document type, and an
            // empty string counts the same as null here.
            if ((null == Entity) || string.IsNullOrEmpty(PathName) || string.IsNullOrEmpty(DocTypeName))
            {
                this.IsValid = false;
            }
            else
            {
                this.IsValid = true;
            }

            // An entity counts as embedded when it has no attachment file name but does carry a
            // Content-ID, and a null entity is never embedded.
            if (null != Entity && string.IsNullOrEmpty(Entity.ContentDisposition_FileName) && !string.IsNullOrEmpty(Entity.ContentID))
            {
                this.IsEmbedded = true;
            }
            else
            {
                this.IsEmbedded = false;
            }

            SkippedByHash = false;
            DocID = "";
            Properties = null;
            // Argument keys are looked up without regard to case through the comparer above, so
            // "Folder" and "folder" name the same entry.
            Arguments = new Dictionary<string, object>(new NoCaseStringsEqualityComparer());
        }

        public LumiSoft.Net.Mime.MimeEntity Entity { get; private set; }

        public string DocTypeName { get; set; }

        public bool IsValid { get; set; }

        public bool SkippedByHash { get; set; }

        public bool IsEmbedded { get; set; }

        public string PathName { get; set; }

        public string DocID { get; set; }

        public Dictionary<string, object> Properties { get; set; }

        public Dictionary<string, object> Arguments { get; set; }

        public string Name
        {
            get
            {
                // Takes the first non-empty value of subject, attachment file name, content-type
                // name and Content-ID, in that order, and falls back to "Untitled" when none of
                // them is set.
                string name = "Untitled";
                if (!string.IsNullOrEmpty(Entity.Subject))
                {
                    name = Entity.Subject;
                }
                else if(!string.IsNullOrEmpty(Entity.ContentDisposition_FileName))
                {
                    name = Entity.ContentDisposition_FileName;
                }
                else if (!string.IsNullOrEmpty(Entity.ContentType_Name))
                {
                    name = Entity.ContentType_Name;
                }
                else if (!string.IsNullOrEmpty(Entity.ContentID))
                {
                    name = Entity.ContentID;
                }
                return name; 
            }
        }
    }

    public static class EmailMessageProperties
    {
        [AmPropertyType(EDM.AMPROPERTYTYPES.AMPROPERTYTYPE_STR)]
        public static readonly string Subject = "Subject";

        [AmPropertyType(EDM.AMPROPERTYTYPES.AMPROPERTYTYPE_STR)]
        public static readonly string From = "From";

        [AmPropertyType(EDM.AMPROPERTYTYPES.AMPROPERTYTYPE_STR)]
        public static readonly string To = "To";

        [AmPropertyType(EDM.AMPROPERTYTYPES.AMPROPERTYTYPE_STR)]
        public static readonly string Cc = "CC";

        [AmPropertyType(EDM.AMPROPERTYTYPES.AMPROPERTYTYPE_STR)]
        public static readonly string Hash = "Hash";

        [AmPropertyType(EDM.AMPROPERTYTYPES.AMPROPERTYTYPE_HYPERLINK)]
        public static readonly string DateSent = "DateSent";

        [AmPropertyType(EDM.AMPROPERTYTYPES.AMPROPERTYTYPE_HYPERLINK)]
        public static readonly string DateReceived = "DateReceived";

        [AmPropertyType(EDM.AMPROPERTYTYPES.AMPROPERTYTYPE_STR)]
        public static readonly string MessageID = "MessageID";

        [AmPropertyType(EDM.AMPROPERTYTYPES.AMPROPERTYTYPE_STR)]
        public static readonly string InReplyTo = "InReplyTo";

        [AmPropertyType(EDM.AMPROPERTYTYPES.AMPROPERTYTYPE_STRMLARRAY)]
        public static readonly string OriginalTo = "OriginalTo";

        [AmPropertyType(EDM.AMPROPERTYTYPES.AMPROPERTYTYPE_STRMLARRAY)]
        public static readonly string OriginalCC = "OriginalCC";

        [AmPropertyType(EDM.AMPROPERTYTYPES.AMPROPERTYTYPE_STRMLARRAY)]
        public static readonly string OriginalFrom = "OriginalFrom";
    }

    /// <summary>
    /// Allowed only on fields, as on the keys above, and the type is set once in the constructor
    /// and then exposed read-only.
    /// </summary>
    [AttributeUsage(AttributeTargets.Field)]
    public sealed class AmPropertyType : Attribute
    {
        private EDM.AMPROPERTYTYPES type;

        public AmPropertyType(EDM.AMPROPERTYTYPES type)
        {
            this.type = type;
        }

        public EDM.AMPROPERTYTYPES PropertyType
        {
            get
            {
                return type;
            }
        }
    } // class AmPropertyType
}
