using System;
using System.Collections.Generic;
using FenveTor.AssetManagement.Settings.Common;

namespace FenveTor.AssetManagement.Settings.ApplicationLink
{
    /// <summary> Base editor capabilities. </summary>
    public interface IApplicationLinkSetEditor : ISetEditor<List<ApplicationLinkSet>>, IDisposable
    {
        /// <summary> Indicates whether changed is applied. </summary>
        bool SetIsChanged { get; }

        /// <summary> Load all data from repository. </summary>
        /// <param name="errorMessages"> Error messages. </param>
        /// <returns> <value>true</value> Error detected. <value>false</value> No error detected. </returns>
        bool Load(out string[] errorMessages);

        /// <summary> Undo any changes. </summary>
        void Undo();

        /// <summary> Validate data. </summary>
        /// <param name="errorMessages"> Error messages. </param>
        /// <returns> <value>true</value> No error detected. <value>false</value> Error detected. </returns>
        bool Validate(out string[] errorMessages);

        /// <summary> Apply changes and write to repository. </summary>
        /// <param name="forcedRewrite"> <value>true</value>Rewrite property names wether changed or not. </param>
        void Write(bool forcedRewrite);
    }
}
