/*
 * Creates tag documents in a repository folder and links each one to a base document through a
 * configured reference type. CreateTags picks a working folder, which may involve a folder-picker
 * dialog. For each TagInfo it then probes for an unused name ("tag.tag", "tag (1).tag", …),
 * creates the document and links it, deleting the document again if linking fails. The folder ID
 * and the name counter are instance state kept between calls, so SetFolderID and SetStartDocNumber
 * change where and under what names later calls create tags. Dispose releases the service provider
 * and the resolved document and reference types.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Settings;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.Settings.Environment;
using MessageBox = System.Windows.Forms.MessageBox;
using DialogResult = System.Windows.Forms.DialogResult;


namespace FenveTor.AssetManagement.Models
{
    public class TagFactory : ITagFactory, IDisposable
    {
        #region Static Fields
        private const string NewTagDocumentName = "tag.tag";
        #endregion

        #region Static Fields
        private const string NewTagDocumentNameOnly = "tag";
        private const string NewTagDocumentExtOnly = "tag";
        /// <summary>
        /// Holds the most recently chosen file name; each iteration of the CreateTags loop
        /// overwrites it before use.
        /// </summary>
        private string szDocumentName = NewTagDocumentName;
        #endregion

        #region Constructors
        /// <summary>
        /// Only repository, hostWindow and settings are null-checked; baseDocument is stored as
        /// given. The link manager is built last because it needs the reference type resolved just
        /// before it, and an unresolved document or reference type aborts construction with
        /// AssetManagementException.
        /// </summary>
        public TagFactory( BCRepository repository
                         , IWin32Window hostWindow
                         , EnvironmentSet settings
                         , BCDocument baseDocument
                         , BCServiceProvider Services = null )
        {
            if( repository == null )
                throw new ArgumentNullException( "repository" );
            if( hostWindow == null )
                throw new ArgumentNullException( "hostWindow" );
            if( settings == null )
                throw new ArgumentNullException( "settings" );

            this.repository = repository;
            this.hostWindow = hostWindow;
            this.settings = settings;
            this.baseDocument = baseDocument;
            this.serviceProvider = new BCServiceProvider( this.repository, Services, hostWindow);

            tagDocumentType = Utilities.GetTagDocumentType( this.settings, this.repository.Environment );
            if( tagDocumentType == null )
                throw new AssetManagementException();

            referenceType = Utilities.GetTagReferenceType( this.settings, this.repository.Environment );
            if( referenceType == null )
                throw new AssetManagementException();
            linkManager  = new DocumentLinkManager( this.repository, this.baseDocument, referenceType, null,hostWindow );
            // A missing referenceSet or an unset flag both yield false, because GetValueOrDefault
            // on a nullable bool returns false.
            referenceIsIncoming = this.settings.referenceSet == null ? false : this.settings.referenceSet.refenceIsIncomingForDocument.GetValueOrDefault();
            iCurrentDocNumber = 0; // Keep track of current document number
        }


        /// <summary>
        /// Runs only when IDisposable.Dispose was not called; passing false means managed members
        /// are left alone and only the Disposed flag is set.
        /// </summary>
        ~TagFactory()
        {
            Dispose( false );
        }
        #endregion

        #region Properties

        protected bool Disposed { get; private set; }

        /// <summary>
        /// Returns null when no tagSet is configured; the value is passed straight to
        /// CreateNewTagDocument.
        /// </summary>
        private string IdPropertyName
        {
            get
            {
                if( settings.tagSet == null )
                    return null;
                return (string)settings.tagSet.idProperty;
            }
        }

        private string ObjectIndicationPropertyName
        {
            get
            {
                if( settings.tagSet == null )
                    return null;
                return (string)settings.tagSet.objectIndicationProperty;
            }
        }

        /// <summary>
        /// Reads baseDocument directly, which the constructor does not check for null.
        /// </summary>
        string ITagFactory.BaseDocumentId
        {
            get
            {
                return baseDocument.ID;
            }
        }
        #endregion

        #region Methods

        #region Interface ITagFactory members

        /// <summary>
        /// Wraps the single TagInfo in a one-element array and returns the first created document
        /// and the first exception entry, which is null when the tag was created and linked.
        /// </summary>
        BCDocument ITagFactory.CreateTag( TagInfo tagInfo, out AssetManagementException exception )
        {
            IEnumerable< AssetManagementException > exceptions;
            BCDocument tag = ( (ITagFactory)this ).CreateTags( new TagInfo[] { tagInfo }, out exceptions ).First();
            exception = exceptions.First();
            return tag;
        }

        /// <summary>
        /// CreateTags overwrites this value with the ID of the folder it actually used, so a
        /// selected folder is remembered for later calls.
        /// </summary>
        void ITagFactory.SetFolderID( string szFolderID )
        {
            m_szFolderID = szFolderID;
        }

        string ITagFactory.GetFolderID()
        {
            return m_szFolderID;
        }
        int ITagFactory.GetCurrentDocNumber()
        {
            return iCurrentDocNumber;
        }
        /// <summary>
        /// Sets where name probing starts; 0 means the first candidate is the plain "tag.tag".
        /// </summary>
        void ITagFactory.SetStartDocNumber( int iNumber )
        {
            iCurrentDocNumber = iNumber;
        }

        /// <summary>
        /// Returns false without querying the repository when either part is null or empty;
        /// otherwise joins them with a backslash.
        /// </summary>
        private bool IsDocumentExist( string szFolderPath, string szDocName )
        {
            bool result = false;
            if( !string.IsNullOrEmpty( szFolderPath ) && !string.IsNullOrEmpty( szDocName ) )
            {
                string szFilePath = szFolderPath + "\\" + szDocName;

                result = repository.FSObjectExists( szFilePath );
            }
            return result;
        }

        /// <summary>
        /// Each TagInfo adds one document slot to the result, holding null when creation failed or
        /// the tag was deleted after a link failure. Alongside it, exceptions receives null on
        /// success or the error that occurred.
        /// </summary>
        IEnumerable< BCDocument > ITagFactory.CreateTags( IEnumerable< TagInfo > tagsInfo, out IEnumerable< AssetManagementException > exceptions )
        {
            if( tagsInfo == null )
                throw new ArgumentNullException( "tagsInfo" );

            List< AssetManagementException > tags_exceptions = new List< AssetManagementException >();
            exceptions = tags_exceptions;
            List< BCDocument > tags = new List< BCDocument >();

            // The folder is disposed when the call returns, after all tags have been created in
            // it.
            using( BCFolder workingFolder = GetWorkingFolder(m_szFolderID))
            {
                // flags is passed by ref to every CreateNewTagDocument call, so any change one
                // call makes carries over to the next tag.
                NewDocFlags flags = NewDocFlags.ndfWatchSource;
                // Set the variable to reflect changes
                m_szFolderID = workingFolder.ID;

                // check if the base document name is already exist then
                // insert counter in the document name

                string szFolderPath = workingFolder.Path;
                foreach( TagInfo tagInfo in tagsInfo )
                {
                    BCDocument tag = null;
                    try
                    {
                        // Increment DocumentName by 1 to avoid duplicacy
                        while ( true )
                        {
                            // Example: with the counter at 0 and "tag.tag" present, the counter
                            // becomes 1 and "tag (1).tag" is tried; if that name is free the loop
                            // stops with it. The counter is never reset here, so later calls keep
                            // counting upward.
                            if (iCurrentDocNumber > 0)
                            {
                                szDocumentName = string.Format("{0} ({1}).{2}", NewTagDocumentNameOnly, iCurrentDocNumber.ToString(), NewTagDocumentExtOnly);
                            }
                            else
                            {
                                szDocumentName = NewTagDocumentName;
                            }

                            if (IsDocumentExist(szFolderPath, szDocumentName))
                            {
                                iCurrentDocNumber++;
                            }
                            else
                                break;
                        }
                        tag = Utilities.CreateNewTagDocument( workingFolder, tagDocumentType, serviceProvider, ref flags, szDocumentName
                                                            , tagInfo.Id, IdPropertyName, tagInfo.Type, ObjectIndicationPropertyName, hostWindow );
                        if (tag != null)
                        {
                            // Moving past the name just used spares the next tag a probe that
                            // would find this new document.
                            iCurrentDocNumber++;
                        }
                        string linkingError;
                        // A successful link records a null entry so the exception list lines up
                        // with the returned tags.
                        if( linkManager.Link( tag, referenceIsIncoming, out linkingError ) )
                            tags_exceptions.Add( null );
                        else
                        {
                            tags_exceptions.Add( new AssetManagementException( linkingError ) );
                            // Deletion is best effort: a MeridianException is swallowed so the
                            // linking error stays the reported one. tag is cleared only when the
                            // delete succeeds, so an undeletable tag is still returned alongside
                            // its error.
                            try
                            {
                                if( tag.CanDelete )
                                {
                                    workingFolder.DeleteFSObjectWithID( tag.ID );
                                    tag = null;
                                }
                            }
                            catch( MeridianException )
                            {
                            }
                        }
                    }
                    catch( Exception exception )
                    {
                        // Any other exception type is wrapped with the generic creation-failed
                        // message. tag then keeps whatever value it had when the failure happened.
                        tags_exceptions.Add( exception is AssetManagementException ? exception as AssetManagementException
                                                                                    : new AssetManagementException( AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_NewObjectCreationFailed, exception ) );
                    }
                    // The document is added even when null, so its position matches the input
                    // TagInfo.
                    tags.Add( tag );
                }
            
                return tags;

            }
        }

        #endregion

        #region Instance Methods

        /// <summary>
        /// In selectable mode the dialog appears only while folderId is empty, so a folder ID
        /// preset through SetFolderID skips it. Cancelling the dialog aborts with an exception.
        /// Picking a folder the user may not create objects in shows an OK/Cancel prompt: OK
        /// reopens the dialog and Cancel aborts. Without tagSet, or when selection is off, the
        /// repository root is used and any preset ID is ignored.
        /// </summary>
        private BCFolder GetWorkingFolder(string szFolderID)
        {
            string folderId = szFolderID;

            if (settings.tagSet != null)
            {
                if (settings.tagSet.newTagsFolderIsSelectable.GetValueOrDefault())
                {
                    using (BCOpenFolderDialog openFolderDialog = new BCOpenFolderDialog(repository, serviceProvider))
                    {
                        openFolderDialog.Description = AssetManagement_Models.AutoCadTagSynchronizerPresenter_SelectFolderForNewObjectsDialog_Description;
                        while (string.IsNullOrEmpty(folderId))
                        {
                            if (!openFolderDialog.ShowDialog(hostWindow))
                            {
                                throw new AssetManagementException(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_NewObjectCreationIsAbortedByUser);
                            }

                            if (!Utilities.IsUserPrivilegedToCreateObjects(openFolderDialog.ObjectID, repository))
                            {
                                if (DialogResult.OK != MessageBox.Show(hostWindow, AssetManagement_Models.TagFactory_DialogText_UserIsNotPrivilegedToCreateNewObjects, AssetManagement_Models.TagFactory_DialogCaption, MessageBoxButtons.OKCancel, MessageBoxIcon.Question))
                                {
                                    throw new AssetManagementException(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_NewObjectCreationIsAbortedByUser);
                                }
                            }
                            else
                                folderId = openFolderDialog.ObjectID;
                        }
                    }
                }
                else
                {
                    folderId = repository.Root.ID;
                }
            }
            else
                folderId = repository.Root.ID;

            // This repeats the privilege check for the root and for a preset ID, since neither
            // went through the dialog's check.
            if (!Utilities.IsUserPrivilegedToCreateObjects(folderId, repository))
            {
                throw new AssetManagementException(AssetManagement_Models.AutoCadTagSynchronizerPresenter_UserHasNotPrivilegeToCreateNewObjects);
            }

            // An ID that does not resolve to a folder fails here with a message-less
            // AssetManagementException.
            BCFolder workingFolder = repository.GetFSObject(folderId) as BCFolder;
            if (workingFolder == null)
            {
                throw new AssetManagementException();
            }

            return workingFolder;
        }

        /// <summary>
        /// Disposes only the service provider, document type and reference type; the repository,
        /// window, base document and link manager are left untouched. The Disposed flag makes
        /// repeated calls no-ops.
        /// </summary>
        protected virtual void Dispose( Boolean disposing )
        {
            if( !Disposed )
            {
                if( disposing )
                {
                    if( serviceProvider != null && !serviceProvider.IsDisposed )
                        serviceProvider.Dispose();
                    if( tagDocumentType != null && !tagDocumentType.IsDisposed )
                        tagDocumentType.Dispose();
                    if( referenceType != null && !referenceType.IsDisposed )
                        referenceType.Dispose();
                }
                Disposed = true;
            }
        }
        #endregion
        #endregion

        #region Fields
        private readonly BCRepository repository;
        private readonly IWin32Window hostWindow;
        private readonly EnvironmentSet settings;
        private readonly BCDocument baseDocument;
        private readonly BCServiceProvider serviceProvider;
        private readonly BCDocumentType tagDocumentType;
        private readonly BCDocRefType referenceType;
        private readonly DocumentLinkManager linkManager;
        private readonly bool referenceIsIncoming;
        /// <summary>
        /// Shared between SetFolderID, GetFolderID and CreateTags.
        /// </summary>
        private string m_szFolderID;
        /// <summary>
        /// Next number to probe when naming tags; incremented for each existing name found and
        /// after each created tag.
        /// </summary>
        private int iCurrentDocNumber;
        #endregion

        #region Interface IDisposable Support
        /// <summary>
        /// Finalization is suppressed because Dispose(true) has already done the cleanup the
        /// finalizer would trigger.
        /// </summary>
        void IDisposable.Dispose()
        {
            Dispose( true );
            GC.SuppressFinalize( this );
        }
        #endregion
    }
}
