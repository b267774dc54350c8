using System;

namespace FenveTor.AssetManagement.Settings.Common
{
    /// <summary> Base loader capabilities. </summary>
    /// <typeparam name="SetT"> Type of loaded data. </typeparam>
    public interface ISetLoader<SetT> : IDisposable
    {
        /// <summary> Load data from repository. </summary>
        /// <param name="notExistsIsValid"> <value>true</value> Don't treat as error if repository doesn't exists. </param>
        SetT Load(bool notExistsIsValid);
    }
}
