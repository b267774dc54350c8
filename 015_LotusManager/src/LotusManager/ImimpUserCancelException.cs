/*
 * Declares an ImimpException subtype that adds nothing but its type, so handlers can react to it
 * separately while generic ImimpException handlers still catch it.
 */
using System;
using System.Runtime.Serialization;

namespace LotusManager
{
    [Serializable]
    public class ImimpUserCancelException : ImimpException
    {
        public ImimpUserCancelException()
            : base()
        {
        }

        public ImimpUserCancelException(string message)
            : base(message)
        {
        }

        public ImimpUserCancelException(String message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Lets the serialization runtime recreate the exception through the base class.
        /// </summary>
        protected ImimpUserCancelException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
