using System;
using System.Collections.Generic;

namespace LotusManager
{
    /// <summary>
    /// The program's settings (LotusManager.ini), and the document types of the connected vault that they
    /// name: MessageDocTypes and AttachDocTypes are null while no vault is connected.
    /// </summary>
    public class ApplicationSettings
    {
        private static readonly char[] separators = new char[] { ';' };

        public ApplicationSettings()
        {
            MessageDocTypeNames = new List<string>();
            AttachDocTypeNames = new List<string>();
            AttachmentFilters = new string[0];
            AttachmentRefType = "Attachment";
        }

        /// <summary>Document type names for messages; empty means every type of the vault.</summary>
        public List<string> MessageDocTypeNames { get; private set; }

        /// <summary>Document type names for attachments; empty means every type of the vault.</summary>
        public List<string> AttachDocTypeNames { get; private set; }

        /// <summary>The reference type that links an attachment to its message.</summary>
        public string AttachmentRefType { get; private set; }

        /// <summary>File names (with wildcards) of attachments that are left out.</summary>
        public string[] AttachmentFilters { get; private set; }

        public bool SkipDocTypesDialog { get; private set; }

        /// <summary>The vault's display names of the message document types, the default first.</summary>
        public List<string> MessageDocTypes { get; set; }

        /// <summary>The vault's display names of the attachment document types, the default first.</summary>
        public List<string> AttachDocTypes { get; set; }

        public void Read(IniFile ini)
        {
            MessageDocTypeNames = Split(ini.GetStringValue("DocumentTypes", "Messages", ""));
            AttachDocTypeNames = Split(ini.GetStringValue("DocumentTypes", "Attachments", ""));
            AttachmentRefType = ini.GetStringValue("Import", "AttachmentRefType", AttachmentRefType);
            AttachmentFilters = Split(ini.GetStringValue("Import", "AttachmentFilter", "")).ToArray();
            SkipDocTypesDialog = ini.GetBooleanValue("Import", "SkipDocTypesDialog", false);
        }

        private static List<string> Split(string names)
        {
            List<string> list = new List<string>();
            foreach (string name in names.Split(separators, StringSplitOptions.RemoveEmptyEntries))
            {
                if (name.Trim().Length > 0)
                {
                    list.Add(name.Trim());
                }
            }
            return list;
        }
    }
}
