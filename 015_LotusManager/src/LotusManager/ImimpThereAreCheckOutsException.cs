/*
 * Exception subtype of ImimpException with no fields or logic; catching it by its own type
 * separates this condition from other ImimpException cases.
 */
using System;
using System.Runtime.Serialization;

namespace LotusManager
{
    [Serializable]
    public class ImimpThereAreCheckOutsException : ImimpException
    {
        public ImimpThereAreCheckOutsException()
            : base()
        {
        }

        public ImimpThereAreCheckOutsException(string message)
            : base(message)
        {
        }

        public ImimpThereAreCheckOutsException(String message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Serialization constructor, protected so it is reached only through the runtime or
        /// derived classes.
        /// </summary>
        protected ImimpThereAreCheckOutsException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
