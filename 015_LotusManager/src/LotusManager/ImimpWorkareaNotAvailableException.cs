/*
 * Adds one more ImimpException subtype; each constructor passes its arguments straight to the
 * base, so message and inner exception behave exactly as in ImimpException.
 */
using System;
using System.Runtime.Serialization;

namespace LotusManager
{
    [Serializable]
    public class ImimpWorkareaNotAvailableException : ImimpException
    {
        public ImimpWorkareaNotAvailableException()
            : base()
        {
        }

        public ImimpWorkareaNotAvailableException(string message)
            : base(message)
        {
        }

        public ImimpWorkareaNotAvailableException(String message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Protected deserialization constructor; derived types would chain to it for their own
        /// serialization support.
        /// </summary>
        protected ImimpWorkareaNotAvailableException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
