/*
 * Checks an EnvironmentSet and collects one message per problem. Validate resets the shared flag
 * and message list, then runs the required-value checks followed by cross-checks that forbid two
 * roles from naming the same property. Each helper that fails appends a message and clears the
 * flag. The message list lives only for one Validate call, and the out array is null when the set
 * passes.
 */
using System;
using System.Collections.Generic;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.AssetManagement.Settings.Common;

namespace FenveTor.AssetManagement.Settings.Environment.Implementation
{
	public class LegacySetValidator:
		AbstractSetValidatorForMeridianEnvironment<EnvironmentSet>
	{
		/// <summary>
		/// Starts true for each Validate call and only ever turns false, each time a helper adds a
		/// message.
		/// </summary>
		private bool validated;
		/// <summary>
		/// Non-null only while Validate runs; the helpers add to it, and it is reset to null in the
		/// finally block.
		/// </summary>
		private List<string> errorMessages;

		#region Public
		public LegacySetValidator(
			BCRepository repository):
			base(repository)
		{}

		#endregion //Public

		#region Protected

		protected override bool Validate(EnvironmentSet set, out string[] errorMessages)
		{
            validated = true;
			this.errorMessages = new List<string>();
			try
			{
				ValidateRequired(set);
				ValidateCrossCompatibility(set);
				// Because validated becomes false only together with an added message, the out
				// array is null exactly when the result is true.
				if (validated || this.errorMessages.Count == 0)
					errorMessages = null;
				else
					errorMessages = this.errorMessages.ToArray();
			}
			finally
			{
                // Dropping the list after each call means every validation starts with a fresh
                // list.
                this.errorMessages = null;
			}
			return validated;
		}
		#endregion //Protected

		#region Private

		/// <summary>
		/// A null set or subset is skipped here because ValidateRequired already reports its fields
		/// as missing. Each pair is checked from the first value only: that value must be populated
		/// for the equality test to fire.
		/// </summary>
		private void ValidateCrossCompatibility(EnvironmentSet set)
		{
			if (set == null)
				return;

            if (set.tagSet != null)
            {
                ValidatePopulatedAndNotEqual(set.tagSet.idProperty, AssetManagement_Settings.Environment_PropertyName_TagSet_idProperty,
                    set.tagSet.descriptionProperty, AssetManagement_Settings.Environment_PropertyName_TagSet_descriptionProperty);
                ValidatePopulatedAndNotEqual(set.tagSet.applicationProperty, AssetManagement_Settings.Environment_PropertyName_TagSet_applicationProperty,
                    set.tagSet.idProperty, AssetManagement_Settings.Environment_PropertyName_TagSet_idProperty);
                ValidatePopulatedAndNotEqual(set.tagSet.applicationProperty, AssetManagement_Settings.Environment_PropertyName_TagSet_applicationProperty,
                    set.tagSet.descriptionProperty, AssetManagement_Settings.Environment_PropertyName_TagSet_descriptionProperty);
                ValidatePopulatedAndNotEqual(set.tagSet.objectIndicationProperty, AssetManagement_Settings.Environment_PropertyName_TagSet_objectIndicationProperty,
                    set.tagSet.idProperty, AssetManagement_Settings.Environment_PropertyName_TagSet_idProperty);
                ValidatePopulatedAndNotEqual(set.tagSet.objectIndicationProperty, AssetManagement_Settings.Environment_PropertyName_TagSet_objectIndicationProperty,
                    set.tagSet.descriptionProperty, AssetManagement_Settings.Environment_PropertyName_TagSet_descriptionProperty);
            }


			// Documents need only distinct id and description properties.
			if (set.documentSet != null)
				ValidatePopulatedAndNotEqual(
					set.documentSet.idProperty, AssetManagement_Settings.Environment_PropertyName_DocumentSet_idProperty,
					set.documentSet.descriptionProperty, AssetManagement_Settings.Environment_PropertyName_DocumentSet_descriptionProperty);
		}

		/// <summary>
		/// A missing set or subset maps each of its fields to null, so it yields one not-populated
		/// message per required field instead of an exception. Example: a set without a
		/// referenceSet produces two messages, one for the reference type and one for the
		/// incoming-reference flag.
		/// </summary>
		private void ValidateRequired(EnvironmentSet set)
		{
            ValidateRequired(set == null || set.tagSet == null ? null : set.tagSet.documentType, AssetManagement_Settings.Environment_PropertyName_TagSet_documentType);

            ValidateRequired(set == null || set.tagSet == null ? null : set.tagSet.idProperty,
				AssetManagement_Settings.Environment_PropertyName_TagSet_idProperty);
            ValidateRequired(set == null || set.tagSet == null ? null : set.tagSet.descriptionProperty,
				AssetManagement_Settings.Environment_PropertyName_TagSet_descriptionProperty);
            ValidateRequired(set == null || set.tagSet == null ? null : set.tagSet.globalSearchScope,
				AssetManagement_Settings.Environment_PropertyName_TagSet_globalSearchScope);

            ValidateRequired(set == null || set.documentSet == null ? null : set.documentSet.idProperty, 
				AssetManagement_Settings.Environment_PropertyName_DocumentSet_idProperty);
            ValidateRequired(set == null || set.documentSet == null ? null : set.documentSet.descriptionProperty,
				AssetManagement_Settings.Environment_PropertyName_DocumentSet_descriptionProperty);
            ValidateRequired(set == null || set.documentSet == null ? null : set.documentSet.globalSearchScope,
				AssetManagement_Settings.Environment_PropertyName_DocumentSet_globalSearchScope);

            ValidateRequired(set == null || set.referenceSet == null ? null : set.referenceSet.referenceType,
				AssetManagement_Settings.Environment_PropertyName_ReferenceSet_referenceType);
            // This flag goes to the bool? overload, where only a missing value fails; false is an
            // accepted answer.
            ValidateRequired(set == null || set.referenceSet == null ? null : set.referenceSet.refenceIsIncomingForDocument,
				AssetManagement_Settings.Environment_PropertyName_ReferenceSet_incomingRefenceForDocument);

            ValidateRequired(set == null || set.otherSet == null ? null : set.otherSet.statusMaintenanceProperty,
				AssetManagement_Settings.Environment_PropertyName_OtherSet_statusMaintenanceProperty);

		}

		/// <summary>
		/// A value counts as missing when it is null or equal to the empty id.
		/// </summary>
		private void ValidateRequired(MeridianObjectId value, string propertyName)
		{
			if (value == null || value == (MeridianObjectId)string.Empty)
			{
				errorMessages.Add(string.Format(AssetManagement_Settings.Environment_EnvironmentSetValidator_ErrMsg_requiredValueIsNotPopulated, propertyName));
				validated = false;
			}
		}

		private void ValidateRequired(bool? value, string propertyName)
		{
			if (!value.HasValue)
			{
				errorMessages.Add(string.Format(AssetManagement_Settings.Environment_EnvironmentSetValidator_ErrMsg_requiredValueIsNotPopulated, propertyName));
				validated = false;
			}
		}

		/// <summary>
		/// Example: idProperty and descriptionProperty set to the same id give one equality message
		/// naming both fields. If value1 is empty, nothing is reported, even when value2 is empty
		/// too.
		/// </summary>
		private void ValidatePopulatedAndNotEqual(MeridianObjectId value1, string property1Name, MeridianObjectId value2, string property2Name)
		{
			if (!MeridianObjectId.IsNullOrEmpty(value1) && value1 == value2)
			{
				errorMessages.Add(string.Format(AssetManagement_Settings.Environment_EnvironmentSetValidator_ErrMsg_IllegalValueEquality, property1Name, property2Name));
				validated = false;
			}
		}

		#endregion //Private
	}
}
