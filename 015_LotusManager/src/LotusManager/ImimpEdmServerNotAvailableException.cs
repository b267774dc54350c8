/*
 * Defines a distinct ImimpException subtype that adds no state; its four constructors only forward
 * message, inner exception or serialization data to the base class.
 */
using System;
using System.Runtime.Serialization;

namespace LotusManager
{
    [Serializable]
    public class ImimpEdmServerNotAvailableException : ImimpException
    {
        public ImimpEdmServerNotAvailableException()
            : base()
        {
        }

        public ImimpEdmServerNotAvailableException(string message)
            : base(message)
        {
        }

        public ImimpEdmServerNotAvailableException(String message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Protected so only the serialization runtime and subclasses use it; it restores the
        /// message and inner exception saved by the base.
        /// </summary>
        protected ImimpEdmServerNotAvailableException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
