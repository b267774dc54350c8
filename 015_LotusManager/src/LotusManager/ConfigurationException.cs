using System;

namespace LotusManager
{
    /// <summary>
    /// Exception thrown when errors in the configuration are found.
    /// </summary>
    [Serializable]
    public class ConfigurationException : ImimpException
    {
        /// <summary>
        /// Instantiates the ConfigurationException class without arguments.
        /// </summary>
        public ConfigurationException() : base()
        {
        }

        /// <summary>
        /// Instantiates the ConfigurationException class with the specified exception message.
        /// </summary>
        /// <param name="message">The exception message string.</param>
        public ConfigurationException(string message) : base(message)
        {
        }

        /// <summary>
        /// Instantiates the ConfigurationException class with the specified exception message and inner exception.
        /// </summary>
        /// <param name="message">The exception message string.</param>
        /// <param name="innerException">The inner exception.</param>
        public ConfigurationException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
