/*
 * Marker exception type whose constructors all delegate to ImimpException, letting a handler tell
 * this case apart by type alone, since it carries no extra data.
 */
using System;
using System.Runtime.Serialization;

namespace LotusManager
{
    [Serializable]
    public class ImimpMissingDocTypeException : ImimpException
    {
        public ImimpMissingDocTypeException()
            : base()
        {
        }

        public ImimpMissingDocTypeException(string message)
            : base(message)
        {
        }

        public ImimpMissingDocTypeException(String message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Together with the Serializable attribute, this lets the exception be reconstructed after
        /// runtime serialization.
        /// </summary>
        protected ImimpMissingDocTypeException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
