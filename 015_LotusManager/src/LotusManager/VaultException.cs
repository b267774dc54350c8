using System;

namespace LotusManager
{
    /// <summary>
    /// Exception thrown when an error in Lotus Manager use or configuration of a vault is found.
    /// </summary>
    [Serializable]
    public class VaultException : ImimpException
    {
        /// <summary>
        /// Instantiates the VaultException class with no arguments.
        /// </summary>
        public VaultException() : base()
        {
        }

        /// <summary>
        /// Instantiates the VaultException class with the specified exception message.
        /// </summary>
        /// <param name="message">The exception message string.</param>
        public VaultException(string message) : base(message)
        {
        }

        /// <summary>
        /// Instantiates the VaultException class with the specified exception message and inner exception.
        /// </summary>
        /// <param name="message">The exception message string.</param>
        /// <param name="innerException">The inner exception.</param>
        public VaultException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
