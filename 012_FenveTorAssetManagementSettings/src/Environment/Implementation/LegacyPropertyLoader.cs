/*
 * Fills an EnvironmentSet from the general-settings property stored under the legacy property set.
 * The base class Load supplies the parsed XML. Parse finds the properties element under the root
 * and builds each of the five sections from the text of its child nodes. That text is read through
 * GetStoredValue and converted either by the local helpers or by casts to the Meridian identifier
 * types.
 */
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.InnoCielo.Meridian.Server;
using System;
using System.Xml;
namespace FenveTor.AssetManagement.Settings.Environment.Implementation
{
	public class LegacyPropertyLoader : AbstractSetFromMeridianEnvironmentLoader<EnvironmentSet>
	{
		private static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(LegacyPropertyLoader));
		public LegacyPropertyLoader(BCRepository repository) : base(repository, Names.Legacy.StoragePropertySetName, Names.Legacy.GeneralSettingsPropertyName)
		{
		}
		protected override void Parse(XmlDocument document)
		{
			try
			{
				// When the root/properties path is absent, set stays as the empty instance that
				// Load created, so the result is a default EnvironmentSet rather than an error.
				XmlNode xmlNode = document.SelectSingleNode("/" + Names.Legacy.GeneralSettingsTagName + "/" + Names.Legacy.PropertiesTagName);
				if (xmlNode != null)
				{
					this.set = new EnvironmentSet(this.loadTagSet(xmlNode), this.loadDocumentSet(xmlNode), this.loadReferenceSet(xmlNode), this.loadOtherSet(xmlNode), this.loadTextSearchSet(xmlNode));
				}
			}
			catch (Exception e)
			{
				// Errors are logged and wrapped here; Load then wraps the result again with its
				// own parsing and loading messages.
				LegacyPropertyLoader.logger.Error(AssetManagement_Settings.Environment_LPLoader_ErrMsg_XmlParsingError, e);
				throw new SetLoaderException(AssetManagement_Settings.Environment_LPLoader_ErrMsg_XmlParsingError, e);
			}
		}
		private TagSet loadTagSet(XmlNode propertiesNode)
		{
			// Each identifier is read as text and cast to its Meridian type; a missing node passes
			// null into that cast.
			return new TagSet((MeridianDocumentTypeId)this.GetStoredValue(propertiesNode, Names.Legacy.TagDocType), (MeridianPropertyId)this.GetStoredValue(propertiesNode, Names.Legacy.ObjectNumberProperty), (MeridianPropertyId)this.GetStoredValue(propertiesNode, Names.Legacy.ObjectDescriptionProperty), (MeridianPropertyId)this.GetStoredValue(propertiesNode, Names.Legacy.ObjectApplicationProperty), (MeridianPropertyId)this.GetStoredValue(propertiesNode, Names.Legacy.PBSLevelProperty), this.scopeConvert(this.GetStoredValue(propertiesNode, Names.Legacy.SearchAllPropsObj)), this.newTagsFolderIsSelectableConvert(this.GetStoredValue(propertiesNode, Names.NewTagsFolderIsSelectable)), (MeridianNavigationViewDisplayId)this.GetStoredValue(propertiesNode, Names.Legacy.TagViewName));
		}
		private DocumentSet loadDocumentSet(XmlNode propertiesNode)
		{
			return new DocumentSet((MeridianDocumentTypeId)this.GetStoredValue(propertiesNode, Names.RefPlaceholderDocType), (MeridianPropertyId)this.GetStoredValue(propertiesNode, Names.Legacy.DocumentAssetNumberProperty), (MeridianPropertyId)this.GetStoredValue(propertiesNode, Names.Legacy.DocumentDescription1Property), (MeridianPropertyId)this.GetStoredValue(propertiesNode, Names.Legacy.DocumentDescription2Property), this.scopeConvert(this.GetStoredValue(propertiesNode, Names.Legacy.SearchAllPropsDoc)), (MeridianNavigationViewDisplayId)this.GetStoredValue(propertiesNode, Names.Legacy.DocViewName));
		}
		private ReferenceSet loadReferenceSet(XmlNode propertiesNode)
		{
			return new ReferenceSet((MeridianReferenceTypeId)this.GetStoredValue(propertiesNode, Names.Legacy.DocRefType), this.referenceDirectionConvert(this.GetStoredValue(propertiesNode, Names.Legacy.ReferenceDirection)), this.tag2TagReferencesAreVisibleConvert(this.GetStoredValue(propertiesNode, Names.Tag2TagReferencesAreVisible)));
		}
		private OtherSet loadOtherSet(XmlNode propertiesNode)
		{
			return new OtherSet((MeridianPropertyId)this.GetStoredValue(propertiesNode, Names.Legacy.StatusMaintenanceProperty), (MeridianDocumentTypeId)this.GetStoredValue(propertiesNode, Names.TagSyncReportDocumentType));
		}
		private TextSearchSet loadTextSearchSet(XmlNode propertiesNode)
		{
			// The regular expression is kept as raw text, or null when the node is absent.
			return new TextSearchSet(this.GetStoredValue(propertiesNode, Names.Legacy.RegularExpression));
		}
		/// <summary>
		/// "2" gives true and any other present value gives false. A missing node gives null,
		/// unlike the flag helpers below, which never return null.
		/// </summary>
		private bool? referenceDirectionConvert(string value)
		{
			if (value != null)
			{
				return new bool?(value == "2");
			}
			return null;
		}
		/// <summary>
		/// The comparison ignores case, so "true" and "True" both give true; a missing node gives
		/// false, so the result always has a value.
		/// </summary>
		private bool? scopeConvert(string value)
		{
			if (value != null)
			{
				return new bool?(value.ToUpper() == "TRUE");
			}
			return new bool?(false);
		}
		private bool? newTagsFolderIsSelectableConvert(string value)
		{
			if (value != null)
			{
				return new bool?(value.ToUpper() == "TRUE");
			}
			return new bool?(false);
		}
		private bool? tag2TagReferencesAreVisibleConvert(string value)
		{
			if (value != null)
			{
				return new bool?(value.ToUpper() == "TRUE");
			}
			return new bool?(false);
		}
	}
}
