/*
 * Exception types for loading, editing, validating and writing settings sets. Each derives from
 * AssetManagementException with the usual three constructors and adds no members. Only
 * SetLoaderException is public; the others have no access modifier and are internal.
 */
using FenveTor.AssetManagement.Common;
using log4net;
using System;

namespace FenveTor.AssetManagement.Settings.Common{
    public class SetLoaderException : AssetManagementException
    {
        public SetLoaderException() : base() { }
        public SetLoaderException( string message ) : base( message ) { }
        public SetLoaderException( string message, Exception innerException ) : base( message, innerException ) { }
    }

    class SetEditorException : AssetManagementException
    {
        public SetEditorException() : base() { }
        public SetEditorException( string message ) : base( message ) { }
        public SetEditorException( string message, Exception innerException ) : base( message, innerException ) { }
    }

    class SetValidatorException : AssetManagementException
    {
        public SetValidatorException() : base() { }
        public SetValidatorException( string message ) : base( message ) { }
        public SetValidatorException( string message, Exception innerException ) : base( message, innerException ) { }
    }

    /// <summary>
    /// The writer base class wraps every failure of its constructor and of Write in this type,
    /// nesting two of them when a named step fails.
    /// </summary>
    class SetWriterException : AssetManagementException
    {
        public SetWriterException() : base() { }
        public SetWriterException( string message ) : base( message ) { }
        public SetWriterException( string message, Exception innerException ) : base( message, innerException ) { }
    }
}
