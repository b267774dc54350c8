using System;
using System.Collections.Generic;
using System.Linq;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.InnoCielo.Meridian.Server;
using log4net;

namespace FenveTor.AssetManagement.Settings.ApplicationLink.Implementation
{
    /// <summary> Application link set editor. </summary>
    public class LegacySetEditor : IApplicationLinkSetEditor
    {
        private ISetLoader<List<ApplicationLinkSet>> loader;
        private ISetWriter<IEnumerable<ApplicationLinkSet>> writer;
        private bool setChangedLocked;

        /// <summary> Event raised when set changed. </summary>
        event EventHandler<SetChangedEventArgs> setChanged;

        /// <summary> Log utility. </summary>
        protected static readonly ILog logger = LogManager.GetLogger(typeof(LegacySetEditor));

        /// <summary> Indicates whether changes has been applied since last Load or Write. </summary>
        public bool SetIsChanged { get; private set; }

        /// <summary> Application link set container. </summary>
        private IList<ApplicationLinkSet> list = new List<ApplicationLinkSet>();
        /// <summary> Unchanged application link set container. </summary>
        private IList<ApplicationLinkSet> unchangedList = new List<ApplicationLinkSet>();

        /// <summary> Creates application link editor. </summary>
        /// <param name="repository"> Base repository. </param>
        /// <exception cref="SetEditorException"> Cannot create object. </exception>
        public LegacySetEditor(BCRepository repository)
        {
            Disposed = false;
            try
            {
                // A null repository is thrown here so the catch below logs it and wraps it in
                // SetEditorException like any other construction failure.
                if (null == repository)
                {
                    throw new ArgumentNullException("repository", AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_RepositoryIsNotInitialized);
                }

                loader = new LegacyPropertyLoader(repository);
                writer = new LegacyPropertyWriter(repository);
                SetIsChanged = false;
            }
            catch (Exception exception)
            {
                logger.Error(AssetManagement_Settings.ApplicationLink_LEditor_ErrMsg_CannotCreateObject, exception);
                throw new SetEditorException(AssetManagement_Settings.ApplicationLink_LEditor_ErrMsg_CannotCreateObject, exception);
            }
        }

        /// <summary> Frees unmanaged resource. Called by garbage collector if Dispose does not called. </summary>
        ~LegacySetEditor()
        {
            Dispose(false);
        }

        /// <summary> Indicates whether object is disposed. </summary>
        protected bool Disposed { get; private set; }

        /// <summary> Frees disposable resource. Don't call internal objects after Dispose called. </summary>
        void IDisposable.Dispose()
        {
            Dispose(true);
            // The finalizer is no longer needed once resources have been released.
            GC.SuppressFinalize(this);
        }

        /// <summary> Release all resources.  </summary>
        protected virtual void Dispose(bool disposing)
        {
            // Repeated Dispose calls do nothing.
            if (Disposed)
            {
                return;
            }

            // The loader and writer are only disposed on an explicit Dispose. The finalizer path
            // only marks the object as disposed.
            if (disposing)
            {
                if (null != loader)
                {
                    loader.Dispose();
                    loader = null;
                }
                if (null != writer)
                {
                    writer.Dispose();
                    writer = null;
                }
            }
            Disposed = true;
        }

        /// <summary> Gets or sets the application link settings. </summary>
        /// <exception cref="SetEditorException"> Cannot accept or publish data. </exception>
        private List<ApplicationLinkSet> Set
        {
            get
            {
                try
                {
                    // Callers get copies of the stored items, so editing the returned list does
                    // not change the editor until it is assigned back. Null entries stay null.
                    List<ApplicationLinkSet> clonedSet = new List<ApplicationLinkSet>();
                    foreach (ApplicationLinkSet item in list)
                    {
                        clonedSet.Add(null == item ? null : new ApplicationLinkSet(item));
                    }
                    return clonedSet;
                }
                catch (Exception exception)
                {
                    logger.Error(AssetManagement_Settings.ApplicationLink_LEditor_ErrMsg_CannotPublishData, exception);
                    throw new SetEditorException(AssetManagement_Settings.ApplicationLink_LEditor_ErrMsg_CannotPublishData, exception);
                }
            }
            set
            {
                try
                {
                    // The value is copied, so later changes to the caller's list do not reach the
                    // editor.
                    setChangedLocked = true;
                    list = clone(value);
                    setChangedLocked = false;
                    raiseSetChanged();
                }
                catch (Exception exception)
                {
                    logger.Error(AssetManagement_Settings.ApplicationLink_LEditor_ErrMsg_CannotAcceptData, exception);
                    throw new SetEditorException(AssetManagement_Settings.ApplicationLink_LEditor_ErrMsg_CannotAcceptData, exception);
                }
            }
        }

        /// <summary>
        /// The interface reaches the private Set, so its copy-on-read and copy-on-write rules apply
        /// to all callers.
        /// </summary>
        List<ApplicationLinkSet> ISetEditor<List<ApplicationLinkSet>>.Set
        {
            get { return Set; }
            set { Set = value; }
        }

        event EventHandler<SetChangedEventArgs> ISetEditor<List<ApplicationLinkSet>>.setChanged
        {
            add { setChanged += value; }
            remove { setChanged -= value; }
        }

        /// <summary> Load data from repository. </summary>
        /// <param name="errorMessages"> Error messages. </param>
        /// <returns> <value>true</value> Error. </returns>
        /// <exception cref="SetEditorException"> Cannot load data. </exception>
        bool IApplicationLinkSetEditor.Load(out string[] errorMessages)
        {
            errorMessages = null;
            try
            {
                try
                {
                    // A missing repository is not an error here. An AssetManagementException
                    // becomes the returned message and an empty list, so Load still succeeds; any
                    // other failure is logged and rethrown as SetEditorException.
                    unchangedList = loader.Load(true);
                }
                catch (AssetManagementException exception)
                {
                    errorMessages = new string[] { ExceptionMessageBuilder.GetMessageWithInner(exception) };
                    unchangedList = new List<ApplicationLinkSet>();
                }

                // The lock stops the event from firing during the assignment, so listeners are
                // notified only once, after the new list is in place.
                setChangedLocked = true;
                list = clone(unchangedList);
                setChangedLocked = false;
                raiseSetChanged();
                SetIsChanged = false;
            }
            catch (Exception exception)
            {
                logger.Error(AssetManagement_Settings.ApplicationLink_LEditor_ErrMsg_CannotLoadData, exception);
                throw new SetEditorException(AssetManagement_Settings.ApplicationLink_LEditor_ErrMsg_CannotLoadData, exception);
            }
            // Returns true when a load error was reported, which is the reverse of Validate, where
            // true means no error.
            return null != errorMessages;
        }

        /// <summary> Undo changes in the object. </summary>
        /// <exception cref="SetEditorException"> Cannot undo changes. </exception>
        void IApplicationLinkSetEditor.Undo()
        {
            try
            {
                // A copy is taken so later edits to the working list do not alter the baseline.
                list = clone(unchangedList);
                SetIsChanged = false;
            }
            catch (Exception exception)
            {
                logger.Error(AssetManagement_Settings.ApplicationLink_LEditor_ErrMsg_CannotUndoChanges, exception);
                throw new SetEditorException(AssetManagement_Settings.ApplicationLink_LEditor_ErrMsg_CannotUndoChanges, exception);
            }
        }

        /// <summary> Write the contained data to repository. </summary>
        /// <param name="forcedRewrite"> <value>true</value> Do not check changes before write. </param>
        /// <exception cref="SetEditorException"> Cannot apply changes. </exception>
        void IApplicationLinkSetEditor.Write(bool forcedRewrite)
        {
            try
            {
                // Nothing is written unless the list changed since the last Load or Write, even
                // when forcedRewrite is true.
                if (SetIsChanged)
                {
                    // The same copy is sent to the writer and then kept as the unchanged baseline,
                    // so Undo restores exactly what was written. The baseline is only replaced if
                    // the writer does not throw.
                    IList<ApplicationLinkSet> clonedSet = clone(Set);
                    writer.Write(clonedSet, forcedRewrite);
                    unchangedList = clonedSet;
                    SetIsChanged = false;
                }
            }
            catch (Exception exception)
            {
                logger.Error(AssetManagement_Settings.ApplicationLink_LEditor_ErrMsg_CannotApplyChanges, exception);
                throw new SetEditorException(AssetManagement_Settings.ApplicationLink_LEditor_ErrMsg_CannotApplyChanges, exception);
            }
        }

        /// <summary> Validates data stored in the editor. </summary>
        /// <param name="errorMessages"> Error messages. </param>
        /// <returns> <value>true</value> No error. </returns>
        /// <exception cref="SetEditorException"> Cannot validate data. </exception>
        bool IApplicationLinkSetEditor.Validate(out string[] errorMessages)
        {
            try
            {
                errorMessages = null;
                return true;
            }
            catch (Exception exception)
            {
                logger.Error(AssetManagement_Settings.ApplicationLink_LEditor_ErrMsg_CannotValidateData, exception);
                throw new SetEditorException(AssetManagement_Settings.ApplicationLink_LEditor_ErrMsg_CannotValidateData, exception);
            }
        }

        /// <summary> Creates a deep copy of application link settings. </summary>
        /// <param name="source"> Normalized application link settings. </param>
        /// <returns> Deep copy of normalized application link settings. </returns>
        private List<ApplicationLinkSet> clone(IEnumerable<ApplicationLinkSet> source)
        {
            // A null source gives null rather than an empty list.
            return null == source
                ? null
                : source.Select(p => new ApplicationLinkSet(p)).ToList();
        }

        /// <summary> Raises changed event if <see cref="setChangedLocked"/> is <value>false</value>.</summary>
        private void raiseSetChanged()
        {
            // Every raise marks the set as changed, even while the event is locked.
            SetIsChanged = true;
            if (false == setChangedLocked)
            {
                // The handler is read into a local first, so a handler removed between the null
                // check and the call cannot cause a null invocation.
                var changed = setChanged;
                if (null != changed)
                {
                    changed(this, new SetChangedEventArgs());
                }
            }
        }
    }
}
