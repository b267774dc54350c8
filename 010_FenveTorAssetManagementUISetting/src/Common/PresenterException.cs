using System;

using FenveTor.AssetManagement.Common;

namespace FenveTor.AssetManagement.UI.Settings.Common
{
    /// <summary>
    /// Presenter exception.
    /// </summary>
    class PresenterException : AssetManagementException
    {
        /// <summary>
        ///  Constructor.
        /// </summary>
        public PresenterException()
            : base()
        {

        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="message"></param>
        public PresenterException(string message)
            : base(message)
        {

        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="message"></param>
        /// <param name="innerException"></param>
        public PresenterException(string message, Exception innerException)
            : base(message, innerException)
        {

        }
    }
}
