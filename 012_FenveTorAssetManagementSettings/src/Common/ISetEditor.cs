using System;

namespace FenveTor.AssetManagement.Settings.Common
{
    /// <summary> Base editor capabilities. </summary>
    /// <typeparam name="SetT"> Type of data stored in editor. </typeparam>
    public interface ISetEditor<SetT> : IDisposable
    {
        /// <summary> Gets or stores data just as a given. No backup is made. </summary>
        SetT Set { get; set; }

        /// <summary> Event raised when set changed. </summary>
        event EventHandler<SetChangedEventArgs> setChanged;
    }
}
