using System;

namespace FenveTor.AssetManagement.Settings.Common
{
    /// <summary> Base writer capabilities. </summary>
    /// <typeparam name="setT"> Type of data to be written into setttings repository. </typeparam>
    internal interface ISetWriter<setT> : IDisposable
    {
        /// <summary> Write data to repository. </summary>
        /// <param name="set"> Data to write. </param>
        /// <param name="forcedRewrite"> Rewrites property in the repository any case. </param>
        void Write(setT set, bool forcedRewrite);
    }
}
