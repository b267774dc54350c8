/*
 * Base class for validators of a settings set. It requires a repository at construction and keeps
 * the reference until disposed. The ISetValidator call is routed to the subclass's protected
 * Validate, and any exception is logged and wrapped.
 */
using FenveTor.AssetManagement.Common;
using FenveTor.InnoCielo.Meridian.Server;
using log4net;
using System;

namespace FenveTor.AssetManagement.Settings.Common{
    public abstract class AbstractSetValidatorForMeridianEnvironment<SetT> : ISetValidator<SetT>, IDisposable
    {
        private static readonly ILog logger = LogManager.GetLogger( typeof(AbstractSetValidatorForMeridianEnvironment<SetT>) );

        private BCRepository repository = null;

        public AbstractSetValidatorForMeridianEnvironment( BCRepository repository )
        {
            Disposed = false;

            // A null repository throws here, and the exception is caught below, logged and
            // rethrown as a SetValidatorException.
            try
            {
                if ( repository == null )
                    throw new ArgumentNullException( "repository", AssetManagement_Settings.Common_AMESValidator_ErrMsg_RepositoryIsNotInitialized );
                this.repository = repository;
            }
            catch ( Exception exc )
            {
                logger.Error( AssetManagement_Settings.Common_AMESValidator_ErrMsg_CannotCreateObject, exc );
                throw new SetValidatorException( AssetManagement_Settings.Common_AMESValidator_ErrMsg_CannotCreateObject, exc );
            }
        }

        ~AbstractSetValidatorForMeridianEnvironment()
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
        /// Idempotent; disposing only drops the repository reference and sets Disposed.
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
        /// The subclass returns whether the set is valid and fills errorMessages.
        /// </summary>
        protected abstract bool Validate( SetT set, out String[] errorMessages );

        /// <summary>
        /// A normal true or false result passes through unchanged. Only exceptions are logged and
        /// rethrown as SetLoaderException with the validation-error message.
        /// </summary>
        bool ISetValidator<SetT>.Validate( SetT set, out String[] errorMessages )
        {
            try
            {
                return this.Validate( set, out errorMessages );
            }
            catch ( Exception exc )
            {
                logger.Error( AssetManagement_Settings.Common_AMESValidator_ErrMsg_ValidationError, exc );
                throw new SetLoaderException( AssetManagement_Settings.Common_AMESValidator_ErrMsg_ValidationError, exc );
            }
        }
    }
}
