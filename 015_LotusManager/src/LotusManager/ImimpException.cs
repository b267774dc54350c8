/*
 * Common base for the exception types shown here; it derives from ApplicationException and only
 * passes constructor arguments through, so one catch of ImimpException handles each subtype below.
 */
using System;
using System.Runtime.Serialization;

namespace LotusManager
{
    [Serializable]
    public class ImimpException : ApplicationException
    {
        public ImimpException()
            : base()
        {
        }

        public ImimpException(string message)
            : base(message)
        {
        }

        public ImimpException(String message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Subclasses chain their serialization constructors to this one.
        /// </summary>
        protected ImimpException(SerializationInfo info, StreamingContext context) 
            : base(info, context)
        {
        }

    }
}
