/*
 * Thin exception class deriving from ImimpException and set apart only by its type; the message
 * and inner-exception overloads forward unchanged to the base.
 */
using System;
using System.Runtime.Serialization;

namespace LotusManager
{
    [Serializable]
    public class ImimpTableNotAvailableException : ImimpException
    {
        public ImimpTableNotAvailableException()
            : base()
        {
        }

        public ImimpTableNotAvailableException(string message)
            : base(message)
        {
        }

        public ImimpTableNotAvailableException(String message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Rebuilds an instance from serialized data by handing info and context to ImimpException.
        /// </summary>
        protected ImimpTableNotAvailableException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
