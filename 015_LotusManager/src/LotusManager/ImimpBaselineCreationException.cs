/*
 * Declares an exception type with no members beyond the base constructors, so callers can catch it
 * apart from other ImimpException types or through that shared base.
 */
using System;
using System.Runtime.Serialization;

namespace LotusManager
{
    [Serializable]
    public class ImimpBaselineCreationException : ImimpException
    {
        public ImimpBaselineCreationException()
            : base()
        {
        }

        public ImimpBaselineCreationException(string message)
            : base(message)
        {
        }

        public ImimpBaselineCreationException(String message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Used by runtime serialization to rebuild the exception from stored data.
        /// </summary>
        protected ImimpBaselineCreationException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
