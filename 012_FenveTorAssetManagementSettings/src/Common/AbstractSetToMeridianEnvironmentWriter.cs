/*
 * Stores a settings set as XML in one property of a Meridian repository. Write loads the
 * property's current value, decodes it from UTF-16 bytes and parses it into an XmlDocument. It
 * then lets the subclass merge the set into that document, makes sure the property set and its
 * definition exist, saves the document's outer XML and calls the post-write hook. The constructor
 * fixes the repository and the set and property names that every write uses, and Dispose drops the
 * repository reference. The SetValueNode overloads help subclasses create, update or remove single
 * child elements while merging. Failures in the constructor and in Write reach callers as
 * SetWriterException.
 */
using FenveTor.AssetManagement.Common;
using FenveTor.InnoCielo.Meridian.Server;
using log4net;
using System;
using System.Text;
using System.Xml;

namespace FenveTor.AssetManagement.Settings.Common{
    public abstract class AbstractSetToMeridianEnvironmentWriter<SetT> : ISetWriter<SetT>, IDisposable
    {
        private static readonly ILog logger = LogManager.GetLogger( typeof(AbstractSetToMeridianEnvironmentWriter<SetT>) );

        /// <summary>
        /// How SetValueNode writes a bool? as text: "True"/"False", "1"/"0", or "2"/"1" for
        /// true/false.
        /// </summary>
        protected enum BoolEncoding { TrueFalse, OneZero, TwoOne }

        /// <summary>
        /// Write gets the environment from this field and loads and saves through it; Dispose(true)
        /// sets it to null.
        /// </summary>
        private BCRepository repository = null;

        protected string propertySetName { get; private set; }
        protected string propertyName { get; private set; }
        /// <summary>
        /// The same dotted name is used for loading and for saving. For example, set
        /// "psMaximoLinkSettings" and property "GeneralSettingsXML_MEMO" give
        /// "psMaximoLinkSettings.GeneralSettingsXML_MEMO".
        /// </summary>
        private string fullPropertyName
        {
            get { return propertySetName + "." + propertyName; }
        }

        public AbstractSetToMeridianEnvironmentWriter( BCRepository repository, string propertySetName, string propertyName )
        {
            Disposed = false;

            // A null repository is rejected, and so are null or empty names. The
            // ArgumentNullException thrown here is caught below, so callers see a
            // SetWriterException with it as the inner exception.
            try
            {
                if ( repository == null )
                    throw new ArgumentNullException( "repository", AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_RepositoryIsNotInitialized );
                this.repository = repository;

                if ( string.IsNullOrEmpty( propertySetName ) )
                    throw new ArgumentNullException( "propertySetName", AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_PropertySetNameIsNotSelected );
                if ( string.IsNullOrEmpty( propertyName )  )
                    throw new ArgumentNullException( "propertyName", AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_PropertyNameIsNotSelected );

                this.propertySetName = propertySetName;
                this.propertyName = propertyName;
            }
            catch ( Exception exc )
            {
                logger.Error( AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_CannotCreateObject, exc );
                throw new SetWriterException( AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_CannotCreateObject, exc );
            }
        }

        /// <summary>
        /// On the finalizer path, Dispose(false) only marks the object disposed and leaves the
        /// repository field alone.
        /// </summary>
        ~AbstractSetToMeridianEnvironmentWriter()
        {
            Dispose( false );
        }

        protected bool Disposed { get; private set; }
        void IDisposable.Dispose()
        {
            Dispose( true );
            GC.SuppressFinalize( this );
        }
        /// <summary>
        /// A second call does nothing, because Disposed is already true.
        /// </summary>
        protected virtual void Dispose( bool disposing )
        {
            if ( !this.Disposed )
            {
                if ( disposing )
                {
                    repository = null;
                }

                this.Disposed = true;
            }
        }

        /// <summary>
        /// The subclass writes the set into setDocument. The document holds the stored XML when a
        /// value was read and parsed. It is not filled from storage when the property was DBNull or
        /// an empty string, or after a parse failure that forcedRewrite allowed. Content that the
        /// override leaves alone is saved back as it was.
        /// </summary>
        protected abstract void MergeSetToXml( XmlDocument setDocument, SetT set );
        /// <summary>
        /// Called after the value is saved, with the document exactly as written; by default it
        /// does nothing. If it throws, the value is already stored, but Write still fails with the
        /// post-processing message.
        /// </summary>
        protected virtual void OnDataWritten( BCRepository repository, SetT set, XmlDocument setDocument )
        {
            
        }

        /// <summary>
        /// Before each step, the user-facing message for that step is stored in
        /// errorForInformingUser, so the catch can tell which step failed. forcedRewrite only lets
        /// a stored value that is not valid XML be overwritten.
        /// </summary>
        void ISetWriter<SetT>.Write(SetT set, bool forcedRewrite)
        {
            string errorForInformingUser = null;

            try
            {
                using ( BCEnvironment environment = repository.Environment )
                {
                    XmlDocument setDocument = new XmlDocument();

                    object resultRetrievedFromMeridian = repository.LoadPropertyValue( environment, this.fullPropertyName, PropertyDefFlags.ScriptData );
                    // DBNull means the property has no stored value yet, so the merge starts from
                    // a fresh document.
                    if ( !( resultRetrievedFromMeridian is DBNull ) )
                    { 
                        errorForInformingUser = AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_PropertyValueIsNotCompatible;

                        String oldSetXmlAsString;
                        // The stored value must be a UTF-16 byte array. Anything else becomes null
                        // through 'as', GetString then throws, and the failure carries the
                        // incompatible-value message set just above.
                        oldSetXmlAsString = Encoding.Unicode.GetString( resultRetrievedFromMeridian as byte [] );

                        if ( !String.IsNullOrEmpty( oldSetXmlAsString ) )
                        {
                            try
                            {
                                errorForInformingUser = AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_PropertyValueIsNotValidXmlData;
                                setDocument.LoadXml( oldSetXmlAsString );
                            }
                            catch ( Exception )
                            {
                                // With forcedRewrite, the parse error is swallowed and the new XML
                                // replaces the unreadable value. Without it, the error propagates
                                // with the invalid-XML message.
                                if ( !forcedRewrite )
                                    throw;
                            }
                        }
                    }

                    errorForInformingUser = AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_XmlGenerationError;
                    MergeSetToXml( setDocument, set );

                    errorForInformingUser = AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_ErrorOfPropertyDefinitionExistingCheck;
                    // This must run before SavePropertyValue, so that the property set and
                    // definition being written to exist in the environment.
                    this.CheckAndCreatePropertyDefExisting( environment );

                    errorForInformingUser = AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_PropertyWritingError;
                    // The value is saved as the OuterXml string, while loading above reads a byte
                    // array.
                    repository.SavePropertyValue( environment, this.fullPropertyName, setDocument.OuterXml );

                    errorForInformingUser = AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_PropertyPostWritingProcessingError;
                    OnDataWritten( repository, set, setDocument );
                }
            }
            catch ( Exception exc )
            {
                // The error is wrapped twice: the inner SetWriterException carries the step
                // message and the outer one the general writing-error message. For example, a
                // failed LoadXml yields WritingError, then PropertyValueIsNotValidXmlData, then
                // the XmlException. The step message is null only for failures before the first
                // one is set, such as getting the environment or loading the value.
                if ( !string.IsNullOrEmpty( errorForInformingUser ) )
                    exc = new SetWriterException( errorForInformingUser, exc );

                logger.Error( AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_WritingError, exc );
                throw new SetWriterException( AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_WritingError, exc );
            }
        }

        private void CheckAndCreatePropertyDefExisting( BCEnvironment environment )
        {
			// The writer's own names are used, with a value kind of String | List.
			CheckAndCreatePropertyDefExisting( environment, propertySetName, propertyName, PropertyValueKind.String | PropertyValueKind.List );
        }
        /// <summary>
        /// Finds the named property set or creates it. Then it finds the named definition in that
        /// set, or creates one with constant effectivity and the given value kind. A null from
        /// either New call throws SetWriterException. Nothing is returned; only the fact that both
        /// exist matters.
        /// </summary>
        protected void CheckAndCreatePropertyDefExisting( BCEnvironment environment, string propertySetName, string propertyName, PropertyValueKind propertyValueKind )
        {
            BCPropertySet propertySet = null;
            using ( BCCollection<BCPropertySet> propertySets = environment.PropertySets )
            {
                // The collection is used only for lookup by name. A negative IndexOf means the set
                // is missing and leads to creation below.
                if ( propertySets.IndexOf( propertySetName ) >= 0 )
                    propertySet = propertySets[ propertySetName ];
            }

            if ( propertySet == null )
                if ( ( propertySet = environment.NewPropertySet( propertySetName ) ) == null )
                    throw new SetWriterException( string.Format( AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_CannotCreatePropertySet, propertySetName ) );

            // The property set, found or newly created, is disposed when the method ends.
            using ( propertySet )
            {
                BCPropertyDef propertyDef = null;
                try
                {
                    using ( BCCollection<BCPropertyDef> propertyDefs = propertySet.PropertyDefs )
                    {
                        if ( propertyDefs.IndexOf( propertyName ) >= 0 )
                            propertyDef = propertyDefs[ propertyName ];
                    }

                    if ( propertyDef == null )
                        if ( ( propertyDef = propertySet.NewPropertyDef( propertyName, PropertyEffectivityKind.Constant, propertyValueKind ) ) == null )
                            throw new SetWriterException( string.Format( AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_CannotCreatePropertyDef, propertyName ) );
                }
                finally
                {
                    // The definition object is disposed in every case, including when it was just
                    // created.
                    if ( propertyDef != null )
                        propertyDef.Dispose();
                }
            }
        }

        /// <summary>
        /// path is an XPath relative to parentNode. A non-null value replaces the text of the first
        /// matching node; if nothing matches, a new element named path is appended, so path must
        /// then be a plain element name. A null value removes the match through parentNode, so the
        /// match must be a direct child; with no match, null does nothing. For example, "RootURL"
        /// with "x" on a parent that lacks it adds &lt;RootURL&gt;x&lt;/RootURL&gt;.
        /// </summary>
        protected void SetValueNode( XmlDocument document, XmlNode parentNode, string path, string value )
        {
            try
            {
                XmlNode node = parentNode.SelectSingleNode( path );

                if ( node == null && value != null )
                    node = parentNode.AppendChild( document.CreateNode( XmlNodeType.Element, path, null ) );

                if ( node != null )
                {
                    if ( value == null )
                        parentNode.RemoveChild( node );
                    else
                        node.InnerText = value;
                }
            }
            catch ( Exception exc )
            {
                throw new SetWriterException( string.Format( AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_CannotSetValueForProperty, path, value ), exc );
            }
        }

        /// <summary>
        /// Same rules as the string overload. Null removes the node; otherwise the number's
        /// ToString text is written, so 42 becomes "42".
        /// </summary>
        protected void SetValueNode( XmlDocument document, XmlNode parentNode, string path, ulong? value )
        {
            try
            {
                XmlNode node = parentNode.SelectSingleNode( path );

                if ( node == null && value.HasValue )
                    node = parentNode.AppendChild( document.CreateNode( XmlNodeType.Element, path, null ) );

                if ( node != null )
                {
                    if ( !value.HasValue )
                        parentNode.RemoveChild( node );
                    else
                        node.InnerText = value.Value.ToString();
                }
            }
            catch ( Exception exc )
            {
                throw new SetWriterException( string.Format( AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_CannotSetValueForProperty, path, value ), exc );
            }
        }

        protected void SetValueNode( XmlDocument document, XmlNode parentNode, string path, long? value )
        {
            try
            {
                XmlNode node = parentNode.SelectSingleNode( path );

                if ( node == null && value.HasValue )
                    node = parentNode.AppendChild( document.CreateNode( XmlNodeType.Element, path, null ) );

                if ( node != null )
                {
                    if ( !value.HasValue )
                        parentNode.RemoveChild( node );
                    else
                        node.InnerText = value.Value.ToString();
                }
            }
            catch ( Exception exc )
            {
                throw new SetWriterException( string.Format( AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_CannotSetValueForProperty, path, value ), exc );
            }
        }

        /// <summary>
        /// Writes the id's ToString text, which is its value field for the id types shown. Only a
        /// null id removes the node; an id with an empty value writes an empty element.
        /// </summary>
        protected void SetValueNode<IdT>( XmlDocument document, XmlNode parentNode, string path, IdT value ) where IdT : MeridianObjectId
        {
            try
            {
                XmlNode node = parentNode.SelectSingleNode( path );

                if ( node == null && value != null )
                    node = parentNode.AppendChild( document.CreateNode( XmlNodeType.Element, path, null ) );

                if ( node != null )
                {
                    if ( value == null )
                        parentNode.RemoveChild( node );
                    else
                        node.InnerText = value.ToString();
                }
            }
            catch ( Exception exc )
            {
                throw new SetWriterException( string.Format( AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_CannotSetValueForProperty, path, value ), exc );
            }
        }

        protected void SetValueNode( XmlDocument document, XmlNode parentNode, string path, bool? value )
        {
            SetValueNode( document, parentNode, path, value, BoolEncoding.TrueFalse );
        }
        protected void SetValueNode( XmlDocument document, XmlNode parentNode, string path, bool? value, BoolEncoding encoding )
        {
            string trueString;
            string falseString;

            // Any value outside the three named ones falls to the default and also gets
            // "True"/"False".
            switch ( encoding )
            {
                case BoolEncoding.OneZero:
                    trueString = "1";
                    falseString = "0";
                    break;

                // Here "1" means false, while under OneZero it means true.
                case BoolEncoding.TwoOne:
                    trueString = "2";
                    falseString = "1";
                    break;

                case BoolEncoding.TrueFalse:
                default:
                    trueString = "True";
                    falseString = "False";
                    break;
            }

            SetValueNode( document, parentNode, path, value, trueString, falseString );
        }
        /// <summary>
        /// Takes any pair of strings for true and false, with the same create, update and remove
        /// rules as the other overloads.
        /// </summary>
        protected void SetValueNode( XmlDocument document, XmlNode parentNode, string path, bool? value, string trueString, string falseString )
        {
            try
            {
                XmlNode node = parentNode.SelectSingleNode( path );

                if ( node == null && value.HasValue )
                    node = parentNode.AppendChild( document.CreateNode( XmlNodeType.Element, path, null ) );

                if ( node != null )
                {
                    if ( !value.HasValue )
                        parentNode.RemoveChild( node );
                    else
                        node.InnerText = ( value == true ? trueString : falseString );
                }
            }
            catch ( Exception exc )
            {
                // A null value formats as an empty string in the message.
                throw new SetWriterException( string.Format( AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_CannotSetValueForProperty, path, value ), exc );
            }
        }
    }
}
