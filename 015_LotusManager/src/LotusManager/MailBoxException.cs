using System;

namespace LotusManager
{
    /// <summary>
    /// Exception thrown when there are errors in the mail boxes settings or use.
    /// </summary>
    [Serializable]
    public class MailBoxException : ImimpException
    {
        /// <summary>
        /// Instantiates the MailBoxException class with no arguments.
        /// </summary>
        public MailBoxException() : base()
        {
        }

        /// <summary>
        /// Instantiates the MailBoxException class with the specified exception message.
        /// </summary>
        /// <param name="message">The exception message string.</param>
        public MailBoxException(string message) : base(message)
        {
        }

        /// <summary>
        /// Instantiates the MailBoxException class with the specified exception message and inner exception.
        /// </summary>
        /// <param name="message">The exception message string.</param>
        /// <param name="innerException">The inner exception.</param>
        public MailBoxException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
