using System;

namespace FenveTor.AssetManagement.Settings.Common
{
    /// <summary> Base validator capabilities. </summary>
    /// <typeparam name="SetT"> Type of validated set. </typeparam>
    public interface ISetValidator<SetT> : IDisposable
    {
        /// <summary> Validates a set. </summary>
        /// <param name="set"> Settings to be validated. </param>
        /// <param name="errorMessages"> Error messages. </param>
        /// <returns> <value>true</value> Validation succeeded. <value>false</value> Validation failed. </returns>
        bool Validate(SetT set, out string[] errorMessages);
    }
}
