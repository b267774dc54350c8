namespace LotusManager
{
    using System;
    using System.Collections.Generic;
    using FenveTor.InnoCielo.Interop.AMEdm;

    public partial class AmmFacade
    {
        /// <summary>
        /// Creates the document FullPath (\Folder\Name, the folder made when missing) of the given type, marked
        /// as imported from importedFrom when that is given, then gives it its first version from the file with
        /// CreateNewVersion. Returns the document ID.
        /// </summary>
        public string CreateDocument(string FullPath, string TmpFileName, string DocTypeName, string comment, string versionName,
            IDictionary<string, object> names_and_values, IList<string> references, string importedFrom)
        {
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }

            int idx = FullPath.LastIndexOf('\\');
            string folderPath = idx > 0 ? FullPath.Substring(0, idx) : @"\";
            CreateFolder(folderPath);

            IAMFolder folder = null;
            AMDocument doc = null;
            try
            {
                folder = (IAMFolder)m_rep.GetFSObject(m_rep.PathToID(folderPath));
                doc = folder.NewDocument(DocTypeName);
                doc.DisplayName = FullPath.Substring(idx + 1);
                if (!String.IsNullOrEmpty(importedFrom))
                {
                    doc.ImportedFrom = importedFrom;
                }
            }
            catch (Exception e)
            {
                log.Error(String.Format(LotusManagerUI.Properties.Resources.Facade_CreateDocumentError2, FullPath), e);
                throw;
            }
            finally
            {
                SafelyReleaseObject(doc);
                doc = null;
                SafelyReleaseObject(folder);
                folder = null;
            }
            return CreateNewVersion(FullPath, TmpFileName, comment, versionName, names_and_values, references);
        }

        /// <summary>
        /// Sets one value of a property collection; a property the collection lacks is logged as a warning.
        /// </summary>
        private void SetProperty(AMPropertyCollection props, string name, object value)
        {
            AMProperty prop = null;
            try
            {
                prop = props.Get(name);
                prop.Value = value;
            }
            catch (Exception e)
            {
                log.Warn(String.Format(LotusManagerUI.Properties.Resources.Facade_AmmPropertyNotAvailableError, name), e);
            }
            finally
            {
                SafelyReleaseObject(prop);
                prop = null;
            }
        }
    }
}
