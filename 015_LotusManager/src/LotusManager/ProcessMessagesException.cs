using System;

namespace LotusManager
{
    /// <summary>
    /// Exception to control undesired results found within the processes.
    /// </summary>
    [Serializable]
    public class ProcessMessagesException : ImimpException
    {
        /// <summary>
        /// Instantiates the ProcessMessagesException class with no arguments.
        /// </summary>
        public ProcessMessagesException() : base()
        {
        }

        /// <summary>
        /// Instantiates the ProcessMessagesException class with the specified exception message.
        /// </summary>
        /// <param name="message">The exception message string.</param>
        public ProcessMessagesException(string message) : base(message)
        {
        }

        /// <summary>
        /// Instantiates the ProcessMessagesException class with the specified exception message and inner exception.
        /// </summary>
        /// <param name="message">The exception message string.</param>
        /// <param name="innerException">The inner exception.</param>
        public ProcessMessagesException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
