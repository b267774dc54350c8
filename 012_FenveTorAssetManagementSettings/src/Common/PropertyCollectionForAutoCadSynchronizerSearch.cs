/*
 * Looks up, on demand, the property definitions of one stored property collection with a fixed id
 * and checks them against the two property ids from the tag settings. The constructor builds
 * PropertyIds only when both tag properties are set and distinct; otherwise PropertyIds stays null
 * and the lookup always yields null. The PropertyDefinitions getter caches a successful result and
 * records a failure in stateIsValid, so a failed lookup is not tried again. Disposal releases the
 * cached definitions, and ReSetEnvironment swaps the environment used by later lookups.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.AssetManagement.Settings.Environment;

namespace FenveTor.AssetManagement.Settings.Common
{
    public class PropertyCollectionForAutoCadSynchronizerSearch : IDisposable
    {
        /// <summary>
        /// Converts a fixed string literal on each read; the getter casts it back to string to
        /// search the stored collections.
        /// </summary>
        public static MeridianStoredPropertyCollectionId CollectionId
        {
            get
            {
                return (MeridianStoredPropertyCollectionId)"40FFE290-0D3B-4425-B969-09A4D801B9D8";
            }
        }

        public enum Properties
        {
            TagId,
            ObjectIndication
        }

        /// <summary>
        /// Replaced by ReSetEnvironment and cleared on explicit disposal; each uncached
        /// PropertyDefinitions read queries it.
        /// </summary>
        private BCEnvironment environment;
        private readonly EnvironmentSet settings;
        /// <summary>
        /// Cached result of a successful lookup, owned by this instance and disposed with it.
        /// </summary>
        private BCCollectionBase<BCPropertyDef> propertyDefinitions;

        public IEnumerable<MeridianPropertyId> PropertyIds { get; private set; }

        /// <summary>
        /// Swaps the environment without clearing the cached definitions or the failure flag, so an
        /// earlier cached or failed result stays in effect.
        /// </summary>
        public void ReSetEnvironment( BCEnvironment environment )
        {
            this.environment = environment;
        }

        /// <summary>
        /// Starts true and turns false once any lookup step fails. Nothing resets it, so after a
        /// failure the getter returns null without querying the environment again.
        /// </summary>
        private bool stateIsValid = true;
        public PropertyCollectionForAutoCadSynchronizerSearch( BCEnvironment environment, EnvironmentSet settings )
        {
            if(environment == null)
                throw new ArgumentNullException("environment");
            if(settings == null)
                throw new ArgumentNullException("settings");
            this.environment = environment;
            this.settings = new EnvironmentSet(settings);

            // PropertyIds is built only when both tag properties are non-empty and differ.
            // Example: an id property and an object indication property set to the same id leave
            // PropertyIds null.
            if(this.settings != null && this.settings.tagSet != null && !MeridianObjectId.IsNullOrEmpty(this.settings.tagSet.idProperty) &&
                !MeridianObjectId.IsNullOrEmpty(this.settings.tagSet.objectIndicationProperty) &&
                this.settings.tagSet.idProperty != this.settings.tagSet.objectIndicationProperty )
            {
                PropertyIds = new MeridianPropertyId[]
                {
                    this.settings.tagSet.idProperty,
                    this.settings.tagSet.objectIndicationProperty,
                };
            }
            else
            {
                PropertyIds = null;
            }
            
        }

        /// <summary>
        /// The finalizer passes false, so it releases nothing managed and only marks the instance
        /// disposed.
        /// </summary>
        ~PropertyCollectionForAutoCadSynchronizerSearch()
        {
            Dispose(false);
        }

        private bool Disposed
        {
            get;
            set;
        }

        /// <summary>
        /// As an explicit implementation, this is reached only through an IDisposable reference,
        /// such as a using statement.
        /// </summary>
        void IDisposable.Dispose()
        {
            Dispose( true );
            GC.SuppressFinalize( this );
        }

        /// <summary>
        /// The body runs once; explicit disposal also drops the environment and disposes the cached
        /// definitions.
        /// </summary>
        protected virtual void Dispose( bool disposing )
        {
            if(!Disposed)
            {
                if(disposing)
                {
                    environment = null;
                    if(propertyDefinitions != null)
                    {
                        propertyDefinitions.Dispose();
                        propertyDefinitions = null;
                    }
                }
                Disposed = true;
            }
        }

        public BCCollectionBase<BCPropertyDef> PropertyDefinitions
        {
            get
            {
                // A cached result is returned while it is not disposed; if it was disposed
                // elsewhere, the lookup runs again.
                if(propertyDefinitions != null && !propertyDefinitions.IsDisposed)
                    return propertyDefinitions;
                if(!stateIsValid)
                    return null;

                // The failure is permanent when there are no property ids to match.
                stateIsValid = PropertyIds != null && PropertyIds.Count() > 0;
                if(!stateIsValid)
                    return null;

                using(var storedPropertyDefinitionCollections = environment.StoredPropertyDefCollections)
                {
                    // Searches the environment's stored collections for the fixed id in string
                    // form; a negative index means it is absent, and the failure is recorded.
                    int i = storedPropertyDefinitionCollections.IndexOf( (string)CollectionId );
                    if(i < 0)
                    {
                        stateIsValid = false;
                        return null;
                    }

                    using(var storedPropDefinitionCollection = environment.StoredPropertyDefCollections[i])
                    {
                        // Keeps the definitions only if there are exactly as many as property ids
                        // and each definition's full name equals the id at the same position in
                        // string form, so order matters. Example: definitions named for the object
                        // indication property and then the tag id property fail against ids in the
                        // opposite order.
                        propertyDefinitions = storedPropDefinitionCollection.PropertyDefs;
                        stateIsValid = propertyDefinitions != null && (propertyDefinitions.Count() == PropertyIds.Count());

                        var propDefEnumerator = propertyDefinitions.GetEnumerator();
                        var propIdsEnumerator = PropertyIds.GetEnumerator();
                        while(stateIsValid && propDefEnumerator.MoveNext())
                        {
                            propIdsEnumerator.MoveNext();
                            stateIsValid = (propDefEnumerator.Current.FullName == (string)propIdsEnumerator.Current);
                        }

                        // On a mismatch the fetched definitions are disposed and dropped, so this
                        // read and every later one return null.
                        if(!stateIsValid)
                        {
                            propertyDefinitions.Dispose();
                            propertyDefinitions = null;
                        }
                    }
                }

                return propertyDefinitions;
            }
        }
    }

}
