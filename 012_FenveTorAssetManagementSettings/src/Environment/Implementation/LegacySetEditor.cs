/*
 * Edits the environment settings as five separately editable sections while presenting them to
 * callers as one EnvironmentSet. Load reads the stored set through LegacyPropertyLoader and pushes
 * each section into its own SimpleSetEditor; the whole set is rebuilt from those editors whenever
 * it is read. unchangedSet keeps the last loaded or written state so Undo can restore it, and
 * Write sends the rebuilt set through LegacyPropertyWriter only when SetIsChanged is true. Change
 * events from the section editors are forwarded as this editor's setChanged event, held back
 * during bulk assignments.
 */
using System;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.AssetManagement.Settings.Common;
namespace FenveTor.AssetManagement.Settings.Environment.Implementation
{
	public class LegacySetEditor : IEnvironmentSetEditor, ISetEditor<EnvironmentSet>, IDisposable
	{
		protected static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(LegacySetEditor));
		/// <summary>
		/// True while several sections are assigned together. raiseSetChanged still marks the set
		/// changed but skips the event, so listeners get one notification after all sections are in
		/// place.
		/// </summary>
		private bool setChangedLocked;
		private ISetEditor<TagSet> tagSetEditor = new SimpleSetEditor<TagSet>();
		private ISetEditor<DocumentSet> documentSetEditor = new SimpleSetEditor<DocumentSet>();
		private ISetEditor<ReferenceSet> referenceSetEditor = new SimpleSetEditor<ReferenceSet>();
		private ISetEditor<OtherSet> otherSetEditor = new SimpleSetEditor<OtherSet>();
		private ISetEditor<TextSearchSet> textsearchSetEditor = new SimpleSetEditor<TextSearchSet>();
		private ISetLoader<EnvironmentSet> loader;
		private ISetWriter<EnvironmentSet> writer;
		private ISetValidator<EnvironmentSet> validator;
		private EnvironmentSet unchangedSet = new EnvironmentSet();
		private event EventHandler<SetChangedEventArgs> setChanged;
		public bool SetIsChanged
		{
			get;
			private set;
		}
		public LegacySetEditor(BCRepository repository)
		{
			this.disposed = false;
			try
			{
				if (repository == null)
				{
					throw new ArgumentNullException("repository", AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_RepositoryIsNotInitialized);
				}
				this.loader = new LegacyPropertyLoader(repository);
				this.writer = new LegacyPropertyWriter(repository);
				this.validator = new LegacySetValidator(repository);
				// Every section editor reports to the same handler, so a change in any section
				// marks the whole set changed.
				this.tagSetEditor.setChanged += new EventHandler<SetChangedEventArgs>(this.nestedSetChangedHandler);
				this.documentSetEditor.setChanged += new EventHandler<SetChangedEventArgs>(this.nestedSetChangedHandler);
				this.referenceSetEditor.setChanged += new EventHandler<SetChangedEventArgs>(this.nestedSetChangedHandler);
				this.otherSetEditor.setChanged += new EventHandler<SetChangedEventArgs>(this.nestedSetChangedHandler);
				this.textsearchSetEditor.setChanged += new EventHandler<SetChangedEventArgs>(this.nestedSetChangedHandler);
				this.SetIsChanged = false;
			}
			catch (Exception e)
			{
				// A null repository, like any failure while building the loader, writer or
				// validator, reaches callers as SetEditorException with the original as inner
				// exception.
				throw new SetEditorException(AssetManagement_Settings.Environment_LEditor_ErrMsg_CannotCreateObject, e);
			}
		}
		~LegacySetEditor()
		{
			this.Dispose(false);
		}
		protected bool disposed
		{
			get;
			private set;
		}
		void IDisposable.Dispose()
		{
			this.Dispose(true);
			GC.SuppressFinalize(this);
		}
		protected virtual void Dispose(bool disposing)
		{
			if (!this.disposed)
			{
				// Only an explicit Dispose releases the owned section editors, loader, writer and
				// validator; the finalizer path just marks the object disposed.
				if (disposing)
				{
					if (this.tagSetEditor != null)
					{
						this.tagSetEditor.Dispose();
						this.tagSetEditor = null;
					}
					if (this.documentSetEditor != null)
					{
						this.documentSetEditor.Dispose();
						this.documentSetEditor = null;
					}
					if (this.referenceSetEditor != null)
					{
						this.referenceSetEditor.Dispose();
						this.referenceSetEditor = null;
					}
					if (this.otherSetEditor != null)
					{
						this.otherSetEditor.Dispose();
						this.otherSetEditor = null;
					}
					if (this.textsearchSetEditor != null)
					{
						this.textsearchSetEditor.Dispose();
						this.textsearchSetEditor = null;
					}
					if (this.loader != null)
					{
						this.loader.Dispose();
						this.loader = null;
					}
					if (this.writer != null)
					{
						this.writer.Dispose();
						this.writer = null;
					}
					if (this.validator != null)
					{
						this.validator.Dispose();
						this.validator = null;
					}
				}
				this.disposed = true;
			}
		}
		private EnvironmentSet set
		{
			get
			{
				try
				{
					// A new EnvironmentSet is built from the section editors on every read, so it
					// reflects edits made through any of them up to that moment.
					return new EnvironmentSet(this.tagSetEditor.Set, this.documentSetEditor.Set, this.referenceSetEditor.Set, this.otherSetEditor.Set, this.textsearchSetEditor.Set);
				}
				catch (Exception e)
				{
					LegacySetEditor.logger.Error(AssetManagement_Settings.Environment_LEditor_ErrMsg_CannotPublishData, e);
					throw new SetEditorException(AssetManagement_Settings.Environment_LEditor_ErrMsg_CannotPublishData, e);
				}
			}
			set
			{
				try
				{
					this.setChangedLocked = true;
					this.tagSetEditor.Set = value.tagSet;
					this.documentSetEditor.Set = value.documentSet;
					this.referenceSetEditor.Set = value.referenceSet;
					this.otherSetEditor.Set = value.otherSet;
					this.textsearchSetEditor.Set = value.textsearchSet;
					this.setChangedLocked = false;
					this.raiseSetChanged();
				}
				catch (Exception e)
				{
					LegacySetEditor.logger.Error(AssetManagement_Settings.Environment_LEditor_ErrMsg_CannotAcceptData, e);
					throw new SetEditorException(AssetManagement_Settings.Environment_LEditor_ErrMsg_CannotAcceptData, e);
				}
			}
		}
		EnvironmentSet ISetEditor<EnvironmentSet>.Set
		{
			get
			{
				return this.set;
			}
			set
			{
				this.set = value;
			}
		}
		event EventHandler<SetChangedEventArgs> ISetEditor<EnvironmentSet>.setChanged
		{
			add
			{
				this.setChanged = (EventHandler<SetChangedEventArgs>)Delegate.Combine(this.setChanged, value);
			}
			remove
			{
				this.setChanged = (EventHandler<SetChangedEventArgs>)Delegate.Remove(this.setChanged, value);
			}
		}
		ISetEditor<TagSet> IEnvironmentSetEditor.TagSetEditor
		{
			get
			{
				return this.tagSetEditor;
			}
		}
		ISetEditor<DocumentSet> IEnvironmentSetEditor.DocumentSetEditor
		{
			get
			{
				return this.documentSetEditor;
			}
		}
		ISetEditor<ReferenceSet> IEnvironmentSetEditor.ReferenceSetEditor
		{
			get
			{
				return this.referenceSetEditor;
			}
		}
		ISetEditor<OtherSet> IEnvironmentSetEditor.OtherSetEditor
		{
			get
			{
				return this.otherSetEditor;
			}
		}
		ISetEditor<TextSearchSet> IEnvironmentSetEditor.TextSearchSetEditor
		{
			get
			{
				return this.textsearchSetEditor;
			}
		}
		bool IEnvironmentSetEditor.Load(out string[] errorMessages)
		{
			errorMessages = null;
			try
			{
				try
				{
					// Passing true makes a missing or empty stored property yield a default set
					// instead of an error.
					this.unchangedSet = this.loader.Load(true);
				}
				catch (SetLoaderException e)
				{
					// A loader failure does not abort Load. Its message, including inner messages,
					// is returned to the caller, and the editor falls back to an empty set.
					errorMessages = new string[]
					{
						AssetManagement.Common.ExceptionMessageBuilder.GetMessageWithInner(e)
					};
					this.unchangedSet = new EnvironmentSet();
				}	
				this.setChangedLocked = true;
				this.tagSetEditor.Set = this.unchangedSet.tagSet;
				this.documentSetEditor.Set = this.unchangedSet.documentSet;
				this.referenceSetEditor.Set = this.unchangedSet.referenceSet;
				this.otherSetEditor.Set = this.unchangedSet.otherSet;
				this.textsearchSetEditor.Set = this.unchangedSet.textsearchSet;
				this.setChangedLocked = false;
				this.raiseSetChanged();
				// Reset after raiseSetChanged, which sets the flag to true; swapping these two
				// lines would leave a freshly loaded set marked as changed.
				this.SetIsChanged = false;
			}
			catch (Exception e)
			{
				LegacySetEditor.logger.Error(AssetManagement_Settings.Environment_LEditor_ErrMsg_CannotLoadData, e);
				throw new SetEditorException(AssetManagement_Settings.Environment_LEditor_ErrMsg_CannotLoadData, e);
			}
			// Returns true when loading produced error messages, false when it succeeded.
			return errorMessages != null;
		}
		void IEnvironmentSetEditor.Undo()
		{
			try
			{
				// The setter raises setChanged for the restored values; the flag is cleared
				// afterwards because they match the last loaded or written state.
				this.set = this.unchangedSet;
				this.SetIsChanged = false;
			}
			catch (Exception e)
			{
				throw new SetEditorException(AssetManagement_Settings.Environment_LEditor_ErrMsg_CannotUndoChanges, e);
			}
		}
		void IEnvironmentSetEditor.Write(bool forcedRewrite)
		{
			try
			{
				// With no pending change nothing is written, even when forcedRewrite is true.
				if (this.SetIsChanged)
				{
					EnvironmentSet set = this.set;
					this.writer.Write(set, forcedRewrite);
					// The snapshot advances only after Write returns. If the writer throws,
					// unchangedSet and SetIsChanged stay as they were, so the edits can still be
					// written or undone.
					this.unchangedSet = set;
					this.SetIsChanged = false;
				}
			}
			catch (Exception e)
			{
				throw new SetEditorException(AssetManagement_Settings.Environment_LEditor_ErrMsg_CannotApplyChanges, e);
			}
		}
		bool IEnvironmentSetEditor.Validate(out string[] errorMessages)
		{
			bool result;
			try
			{
				// Validates the set as currently rebuilt from the section editors, not the stored
				// one.
				result = this.validator.Validate(this.set, out errorMessages);
			}
			catch (Exception e)
			{
				throw new SetEditorException(AssetManagement_Settings.Environment_LEditor_ErrMsg_CannotValidateData, e);
			}
			return result;
		}
		private void nestedSetChangedHandler(object sender, SetChangedEventArgs eventArgs)
		{
			this.raiseSetChanged();
		}
		private void raiseSetChanged()
		{
			// The flag is set even while locked, so bulk assignments still count as changes unless
			// a caller clears it afterwards, as Load and Undo do.
			this.SetIsChanged = true;
			if (!this.setChangedLocked)
			{
				EventHandler<SetChangedEventArgs> eventHandler = this.setChanged;
				if (eventHandler != null)
				{
					eventHandler(this, new SetChangedEventArgs());
				}
			}
		}
	}
}
