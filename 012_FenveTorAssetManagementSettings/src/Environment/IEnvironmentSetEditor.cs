using System;
using FenveTor.AssetManagement.Settings.Common;

namespace FenveTor.AssetManagement.Settings.Environment
{
    /// <summary> Base editor capabilities. </summary>
    public interface IEnvironmentSetEditor : ISetEditor<EnvironmentSet>, IDisposable
    {
        /// <summary> Tag set editor. </summary>
        ISetEditor<TagSet> TagSetEditor { get; }

        /// <summary> Document download set editor. </summary>
        ISetEditor<DocumentSet> DocumentSetEditor { get; }

        /// <summary> Reference download set editor. </summary>
        ISetEditor<ReferenceSet> ReferenceSetEditor { get; }

        /// <summary> Other set editor. </summary>
        ISetEditor<OtherSet> OtherSetEditor { get; }

        /// <summary> Text Search editor </summary>
        ISetEditor<TextSearchSet> TextSearchSetEditor { get; }

        /// <summary> Indicates whether set is changed. </summary>
        bool SetIsChanged { get; }

        /// <summary> Load data without undoing changes. </summary>
        /// <param name="errorMessages"> Error messages. </param>
        /// <returns> <value>true</value> No error. <value>false</value> Error. </returns>
        bool Load(out string[] errorMessages);

        /// <summary> Undo any changes, reload data. </summary>
        void Undo();

        /// <summary> Validate data stored in editor just a given. </summary>
        /// <param name="errorMessages"> Error messages. </param>
        /// <returns> <value>true</value> No error. <value>false</value> Error. </returns>
        bool Validate(out string[] errorMessages);

        /// <summary> Write data to repository. Wite just changed properties if forcedRewrite is false. </summary>
        /// <param name="forcedRewrite"> <value>true</value> Write all document set properties. </param>
        void Write(bool forcedRewrite);
    }

}
