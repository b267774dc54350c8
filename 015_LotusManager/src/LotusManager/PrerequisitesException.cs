using System;

namespace LotusManager
{
    /// <summary>
    /// Exception thrown when the prerequisites definition file is incorrectly defined or inconsistencies are found.
    /// </summary>
    [Serializable]
    public class PrerequisitesException : ImimpException
    {
        /// <summary>
        /// Instantiates the PrerequisitesException class with no arguments.
        /// </summary>
        public PrerequisitesException() : base()
        {
        }

        /// <summary>
        /// Instantiates the PrerequisitesException class with the specified exception message.
        /// </summary>
        /// <param name="message">The exception message string.</param>
        public PrerequisitesException(string message) : base(message)
        {
        }

        /// <summary>
        /// Instantiates the PrerequisitesException class with the specified exception message and inner exception.
        /// </summary>
        /// <param name="message">The exception message string.</param>
        /// <param name="innerException">The inner exception.</param>
        public PrerequisitesException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
