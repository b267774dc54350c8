/*
 * Declares another ImimpException subtype that stores nothing of its own, so any detail must
 * travel in the message or inner exception given to its constructors.
 */
using System;
using System.Runtime.Serialization;

namespace LotusManager
{
    [Serializable]
    public class ImimpMissingRefTypeException : ImimpException
    {
        public ImimpMissingRefTypeException()
            : base()
        {
        }

        public ImimpMissingRefTypeException(string message)
            : base(message)
        {
        }

        public ImimpMissingRefTypeException(String message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Needed for deserialization; it defers entirely to the base constructor.
        /// </summary>
        protected ImimpMissingRefTypeException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
