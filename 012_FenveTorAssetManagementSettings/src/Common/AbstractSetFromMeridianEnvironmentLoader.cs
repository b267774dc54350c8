/*
 * Reads one settings property from the Meridian repository environment and turns its stored XML
 * into a SetT object. The constructor joins the set and property names into the full property
 * name. Load fetches the raw value, decodes it as UTF-16 text, loads it into an XmlDocument and
 * hands it to the subclass's Parse, which fills the protected set field that Load then returns.
 * GetStoredValue and the converters help Parse implementations read node text as nullable values.
 */
using FenveTor.InnoCielo.Meridian.Server;
using System;
using System.Text;
using System.Xml;
namespace FenveTor.AssetManagement.Settings.Common
{
	public abstract class AbstractSetFromMeridianEnvironmentLoader<SetT> : ISetLoader<SetT>, IDisposable where SetT : new()
	{
		private static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(AbstractSetFromMeridianEnvironmentLoader<SetT>));
		private BCRepository repository;
		private readonly string fullPropertyName;
		/// <summary>
		/// Subclasses read or assign this field in Parse; Load replaces it with a fresh instance
		/// before each parse, so nothing from an earlier load is returned.
		/// </summary>
		protected SetT set = Activator.CreateInstance<SetT>();
		public AbstractSetFromMeridianEnvironmentLoader(BCRepository repository, string propertySetName, string propertyName)
		{
			this.Disposed = false;
			try
			{
				if (repository == null)
				{
					throw new ArgumentNullException("repository", AssetManagement_Settings.Common_ASFMELoader_ErrMsg_RepositoryIsNotInitialized);
				}
				this.repository = repository;
				if (string.IsNullOrEmpty(propertySetName))
				{
					throw new ArgumentNullException("propertySetName", AssetManagement_Settings.Common_ASFMELoader_ErrMsg_PropertySetNameIsNotSelected);
				}
				if (string.IsNullOrEmpty(propertyName))
				{
					throw new ArgumentNullException("propertyName", AssetManagement_Settings.Common_ASFMELoader_ErrMsg_PropertyNameIsNotSelected);
				}
				// Example: set name "A" and property name "B" give "A.B", the name passed to
				// LoadPropertyValue.
				this.fullPropertyName = propertySetName + "." + propertyName;
			}
			catch (Exception e)
			{
				// Argument errors are logged and rethrown as SetLoaderException with the original
				// as inner exception, so callers never see a bare ArgumentNullException.
				AbstractSetFromMeridianEnvironmentLoader<SetT>.logger.Error(AssetManagement_Settings.Common_ASFMELoader_ErrMsg_CannotCreateObject, e);
				throw new SetLoaderException(AssetManagement_Settings.Common_ASFMELoader_ErrMsg_CannotCreateObject, e);
			}
		}
		~AbstractSetFromMeridianEnvironmentLoader()
		{
			this.Dispose(false);
		}
		protected bool Disposed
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
			if (!this.Disposed)
			{
				if (disposing)
				{
					this.repository = null;
				}
				this.Disposed = true;
			}
		}
		SetT ISetLoader<SetT>.Load(bool notExistsIsValid)
		{
			this.set = Activator.CreateInstance<SetT>();
			// Each step sets message before it runs, so the catch below can report which stage
			// failed.
			string message = null;
			try
			{
				using (BCEnvironment bCEnvironment = this.repository.Environment)
				{
					object obj = this.repository.LoadPropertyValue(bCEnvironment, this.fullPropertyName, PropertyDefFlags.PPD_ONLYLOCAL);
					// DBNull means the property has no value; with notExistsIsValid the default
					// set created above is returned unchanged.
					if (obj is DBNull)
					{
						if (!notExistsIsValid)
						{
							message = AssetManagement_Settings.Common_ASFMELoader_ErrMsg_PropertyIsNotExistsOrPropertyValueIsNotSet;
							throw new InvalidOperationException(message);
						}
					}
					else
					{
						XmlDocument xmlDocument = new XmlDocument();
						message = AssetManagement_Settings.Common_ASFMELoader_ErrMsg_PropertyValueIsNotCompatible;
						// The stored bytes are read as UTF-16 (Encoding.Unicode). A value that is
						// not a byte array makes this call fail, and that failure carries the
						// incompatibility message set just before.
						string xml = Encoding.Unicode.GetString(obj as byte[]);
						if (string.IsNullOrEmpty(xml))
						{
							if (!notExistsIsValid)
							{
								message = AssetManagement_Settings.Common_ASFMELoader_ErrMsg_PropertyIsNotExistsOrPropertyValueIsNotSet;
								throw new InvalidOperationException(message);
							}
						}
						else
						{
							message = AssetManagement_Settings.Common_ASFMELoader_ErrMsg_CannotLoadXmlFromPropertyValue;
							xmlDocument.LoadXml(xml);
							message = AssetManagement_Settings.Common_ASFMELoader_ErrMsg_XmlParsingError;
							this.Parse(xmlDocument);
						}
					}
				}
			}
			catch (Exception e)
			{
				// Failures are wrapped twice: first with the step message when one was set, then
				// with the general loading error, so the outermost message is always the same.
				if (!string.IsNullOrEmpty(message))
				{
					e = new SetLoaderException(message, e);
				}
				AbstractSetFromMeridianEnvironmentLoader<SetT>.logger.Error(AssetManagement_Settings.Common_ASFMELoader_ErrMsg_LoadingError, e);
				throw new SetLoaderException(AssetManagement_Settings.Common_ASFMELoader_ErrMsg_LoadingError, e);
			}
			return this.set;
		}
		protected abstract void Parse(XmlDocument document);
		protected string GetStoredValue(XmlNode parentNode, string path)
		{
			XmlNode xmlNode = null;
			try
			{
				// path is an XPath expression evaluated relative to parentNode; when several nodes
				// match, only the first is used. A malformed expression is reported with the path
				// in the message.
				xmlNode = parentNode.SelectSingleNode(path);
			}
			catch (Exception e)
			{
				throw new SetLoaderException(string.Format(AssetManagement_Settings.Common_ASFMELoader_ErrMsg_CannotGetValueForNode, path), e);
			}
			if (xmlNode != null)
			{
				return xmlNode.InnerText;
			}
			return null;
		}
		protected bool? BoolConvert(string value)
		{
			if (!string.IsNullOrEmpty(value))
			{
				// Only "1" gives true; any other non-empty text, such as "true", gives false, and
				// null or empty gives null.
				return new bool?(value == "1");
			}
			return null;
		}
		protected int? IntConvert(string value)
		{
			int value2;
			// TryParse fails on null, empty or out-of-range text, so "42" gives 42 while "abc"
			// gives null.
			if (!int.TryParse(value, out value2))
			{
				return null;
			}
			return new int?(value2);
		}
		protected ushort? UshortConvert(string value)
		{
			ushort value2;
			// Values outside 0 to 65535 fail to parse: "70000" gives null.
			if (!ushort.TryParse(value, out value2))
			{
				return null;
			}
			return new ushort?(value2);
		}
	}
}
