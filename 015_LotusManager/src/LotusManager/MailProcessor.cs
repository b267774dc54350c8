using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using System.Windows.Forms;
using log4net;
using LumiSoft.Net.Mime;
using LotusManagerUI.Properties;

namespace LotusManager
{
    /// <summary>
    /// The import engine. GetMessage reads an .eml file into an EmailMessage: the message itself saved as .eml
    /// (Items[0], with its properties) and its attachments saved as files (Items[1..]), in a folder of its own
    /// below the temp folder, laid out as the target vault folder. BatchImport brings the valid items into the
    /// vault through AmmFacade as documents of their types, sets the message properties, links the attachments
    /// to their message, releases the documents and commits.
    /// </summary>
    public class MailProcessor : IDisposable
    {
        private static readonly ILog log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);

        private readonly AmmFacade facade = new AmmFacade();
        private readonly FileStorage storage = new FileStorage();
        private string vaultDisplayName = "";
        private string workAreaName = "";
        private string vaultFolder = @"\";
        private bool disposed;

        /// <summary>The window the import runs for; null when it runs unattended.</summary>
        public IWin32Window parentWindow;

        public MailProcessor()
        {
            Manager = new SettingsManager();
            // Files left by an earlier run are not brought into the vault again.
            storage.DeleteFolder(storage.TempFolder);
        }

        public SettingsManager Manager { get; private set; }

        public bool SkipDocTypesDialog
        {
            get { return Manager.ApplicationSettings.SkipDocTypesDialog; }
        }

        /// <summary>Set to stop reading an unattended import after the current message.</summary>
        public bool StopExecution { get; set; }

        /// <summary>
        /// Opens the vault (an empty server, data store or vault name leaves none open) and takes the document
        /// types that the settings name from it. A failure to open is thrown; the document type lists are then
        /// null.
        /// </summary>
        public void ConnectToVault(string serverName, string dataStoreName, string vaultName, string vaultDisplayName, string workAreaName, string vaultFolder)
        {
            ApplicationSettings settings = Manager.ApplicationSettings;
            settings.MessageDocTypes = settings.AttachDocTypes = null;
            this.vaultDisplayName = String.IsNullOrEmpty(vaultDisplayName) ? vaultName : vaultDisplayName;
            this.workAreaName = workAreaName;
            this.vaultFolder = String.IsNullOrEmpty(vaultFolder) ? @"\" : vaultFolder;

            log.Info(String.Format("{0} {1}", Resources.MailProcessor_OpenVaultMsg, this.vaultDisplayName));
            try
            {
                facade.OpenVault(serverName, dataStoreName, vaultName, workAreaName);
            }
            catch (Exception e)
            {
                log.Error(Resources.MailProcessor_OpenVaultError, e);
                throw;
            }
            if (facade.IsVaultConnected())
            {
                settings.MessageDocTypes = facade.GetDocTypes(settings.MessageDocTypeNames);
                settings.AttachDocTypes = facade.GetDocTypes(settings.AttachDocTypeNames);
                log.Info(Resources.MailProcessor_OpenVaultCompleteMsg);
            }
        }

        /// <summary>The vault, work area and folder the import goes to; "" when no vault is connected.</summary>
        public string GetVaultContextString()
        {
            if (!facade.IsVaultConnected())
            {
                return "";
            }
            return vaultDisplayName + (String.IsNullOrEmpty(workAreaName) ? "" : " [" + workAreaName + "]") + " " + vaultFolder;
        }

        public EmailMessage GetMessage(string emlPath)
        {
            log.Info(String.Format("{0} {1}", Resources.MailProcessor_GetMessageMsg, emlPath));
            Mime mime = Mime.Parse(emlPath);
            EmailMessage message = new EmailMessage(mime, EmailStorageFormat.Eml);

            string folder = storage.GetTempFolder(null);
            foreach (string name in vaultFolder.Split(new char[] { '\\' }, StringSplitOptions.RemoveEmptyEntries))
            {
                folder = Path.Combine(folder, name);
            }
            folder = Path.Combine(folder, Path.GetFileNameWithoutExtension(emlPath));
            storage.DeleteFolder(folder);
            storage.CreateFolder(folder);

            MimeEntity main = mime.MainEntity;
            string messageFile = UniquePath(folder, (String.IsNullOrEmpty(main.Subject) ? "Untitled" : main.Subject) + ".eml");
            File.Copy(emlPath, messageFile);
            EmailItem item = new EmailItem(main, messageFile, Default(Manager.ApplicationSettings.MessageDocTypes));
            item.Properties = GetProperties(main, emlPath);
            message.Items.Add(item);

            foreach (MimeEntity attachment in mime.Attachments)
            {
                string name = attachment.ContentDisposition_FileName;
                if (String.IsNullOrEmpty(name))
                {
                    name = String.IsNullOrEmpty(attachment.ContentType_Name) ? attachment.ContentID : attachment.ContentType_Name;
                }
                string path = UniquePath(folder, String.IsNullOrEmpty(name) ? "Untitled" : name);
                File.WriteAllBytes(path, attachment.DataDecoded);
                message.Items.Add(new EmailItem(attachment, path, Default(Manager.ApplicationSettings.AttachDocTypes)));
            }
            return message;
        }

        /// <summary>
        /// Leaves out the attachments that the settings filter out by name and, unless embeddedAttachments is
        /// set, those the message shows inline; their files are deleted.
        /// </summary>
        public void Batch_AttachmentsFiltering(List<EmailMessage> emailList, bool embeddedAttachments)
        {
            foreach (EmailMessage m in emailList)
            {
                for (int i = m.Items.Count - 1; i > 0; i--)
                {
                    EmailItem item = m.Items[i];
                    bool filtered = item.IsEmbedded && !embeddedAttachments;
                    foreach (string filter in Manager.ApplicationSettings.AttachmentFilters)
                    {
                        filtered |= Util.AttachmentMatchesFilter(item.Name, filter);
                    }
                    if (filtered)
                    {
                        log.Info(String.Format("{0} {1}", Resources.MailProcessor_AttachFilteredOut, item.Name));
                        File.Delete(item.PathName);
                        m.Items.RemoveAt(i);
                    }
                }
            }
        }

        /// <summary>
        /// Imports the valid items into the vault: the files, then the message properties, then the links from
        /// each message to its attachments, then their release; the whole is committed at the end, or revoked on
        /// a failure. The counts are logged, and shown to the user when there is a parentWindow.
        /// </summary>
        public void BatchImport(List<EmailMessage> emailList)
        {
            if (!facade.IsVaultConnected())
            {
                log.Warn(Resources.Main_NoVaultSelected);
                return;
            }
            log.Info(Resources.MailProcessor_ProcessMessagesBeginMsg);
            string refType = Manager.ApplicationSettings.AttachmentRefType;
            try
            {
                // The properties the messages carry and the reference type are made in the vault when missing.
                foreach (FieldInfo field in typeof(EmailMessageProperties).GetFields())
                {
                    AmPropertyType type = (AmPropertyType)Attribute.GetCustomAttribute(field, typeof(AmPropertyType));
                    facade.CreateProperty((string)field.GetValue(null), type.PropertyType);
                }
                log.Info(String.Format("{0} {1}", Resources.MailProcessor_CreateDocRefType, refType));
                facade.CheckDocRefType(refType);

                facade.Batch_ImportFiles(storage.TempFolder, emailList);
                facade.Batch_SetProperties(emailList);
                facade.Batch_CreateReferences(emailList, refType);
                facade.Batch_Release(emailList);
                facade.ReOpen(true);
            }
            catch (Exception e)
            {
                log.Error(Resources.MailProcessor_MessageImportFailureError, e);
                facade.ReOpen(false);
                log.Warn(Resources.MailProcessor_TransactionRevokedWarn);
            }

            ItemCounter messages = new ItemCounter();
            ItemCounter documents = new ItemCounter();
            foreach (EmailMessage m in emailList)
            {
                messages.Total++;
                Count(messages, m.Items[0]);
                foreach (EmailItem item in m.Items)
                {
                    documents.Total++;
                    Count(documents, item);
                }
            }
            string messageLine = String.Format("{0}: {1} {2}, {3} {4}, {5} {6}, {7} {8}", Resources.Main_SummaryEmailsHeader, Resources.Main_SummaryEmailsTotal, messages.Total,
                Resources.Main_SummaryEmailsExported, messages.Succeeded, Resources.Main_SummaryEmailsFailed, messages.Failed, Resources.Main_SummaryEmailsSkipped, messages.Skipped);
            string documentLine = String.Format("{0}: {1} {2}, {3} {4}, {5} {6}, {7} {8}", Resources.Main_SummaryDocHeader, Resources.Main_SummaryDocTotal, documents.Total,
                Resources.Main_SummaryDocExported, documents.Succeeded, Resources.Main_SummaryDocFailed, documents.Failed, Resources.Main_SummaryDocSkipped, documents.Skipped);
            log.Info(messageLine);
            log.Info(documentLine);
            if (parentWindow != null)
            {
                MessageBox.Show(parentWindow, messageLine + Environment.NewLine + documentLine, Resources.Main_Summary);
            }
            log.Info(Resources.MailProcessor_ProcessMessagesEndMsg);
        }

        /// <summary>Reads every .eml file of the folder and imports it, without a window.</summary>
        public void UnattendedBatchImport(string emlFolder, bool embeddedAttachments)
        {
            List<EmailMessage> emailList = new List<EmailMessage>();
            foreach (string file in Directory.GetFiles(emlFolder))
            {
                if (StopExecution)
                {
                    break;
                }
                if (!file.EndsWith(".eml", StringComparison.OrdinalIgnoreCase))
                {
                    continue;
                }
                try
                {
                    emailList.Add(GetMessage(file));
                }
                catch (Exception e)
                {
                    log.Error(String.Format("{0} {1}", Resources.MailProcessor_SingleMessageError, file), e);
                }
            }
            Batch_AttachmentsFiltering(emailList, embeddedAttachments);
            BatchImport(emailList);
        }

        /// <summary>Closes the vault, committing; a second call only logs.</summary>
        public void Dispose()
        {
            if (disposed)
            {
                log.Debug(Resources.MailProcessor_DisposeWarn);
                return;
            }
            disposed = true;
            try
            {
                facade.CloseVault();
            }
            finally
            {
                facade.Dispose();
            }
        }

        private static void Count(ItemCounter counter, EmailItem item)
        {
            if (!item.IsValid)
            {
                counter.Update(ImportDocumentResult.Skipped);
                return;
            }
            counter.Seleted++;
            counter.Update(String.IsNullOrEmpty(item.DocID) ? ImportDocumentResult.Failure : ImportDocumentResult.Success);
        }

        private static string Default(List<string> docTypes)
        {
            return docTypes == null || docTypes.Count == 0 ? null : docTypes[0];
        }

        private static Dictionary<string, object> GetProperties(MimeEntity message, string emlPath)
        {
            Dictionary<string, object> properties = new Dictionary<string, object>();
            Put(properties, EmailMessageProperties.Subject, message.Subject);
            Put(properties, EmailMessageProperties.From, message.From.ToAddressListString());
            Put(properties, EmailMessageProperties.To, message.To.ToAddressListString());
            Put(properties, EmailMessageProperties.Cc, message.Cc.ToAddressListString());
            Put(properties, EmailMessageProperties.MessageID, message.MessageID);
            Put(properties, EmailMessageProperties.InReplyTo, message.InReplyTo);
            if (message.Date != DateTime.MinValue)
            {
                properties[EmailMessageProperties.DateSent] = message.Date;
            }
            using (SHA1 sha = SHA1.Create())
            {
                properties[EmailMessageProperties.Hash] = BitConverter.ToString(sha.ComputeHash(File.ReadAllBytes(emlPath))).Replace("-", "");
            }
            return properties;
        }

        private static void Put(Dictionary<string, object> properties, string name, string value)
        {
            if (!String.IsNullOrEmpty(value))
            {
                properties[name] = value;
            }
        }

        /// <summary>A path in the folder for this name, made safe as a vault name and numbered when it is taken.</summary>
        private static string UniquePath(string folder, string name)
        {
            foreach (char c in "\\/:*?\"<>|")
            {
                name = name.Replace(c, '_');
            }
            foreach (char c in Path.GetInvalidFileNameChars())
            {
                name = name.Replace(c, '_');
            }
            string path = Path.Combine(folder, name.Trim());
            for (int k = 2; File.Exists(path); k++)
            {
                path = Path.Combine(folder, String.Format("{0} ({1}){2}", Path.GetFileNameWithoutExtension(name).Trim(), k, Path.GetExtension(name)));
            }
            return path;
        }
    }
}
