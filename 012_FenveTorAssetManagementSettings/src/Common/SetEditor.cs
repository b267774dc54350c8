/*
 * A minimal ISetEditor that holds one set, starting from new SetT(). Replacing the set through the
 * interface property raises setChanged; both members are reachable only through ISetEditor.
 */
using FenveTor.AssetManagement.Common;
using log4net;
using System;
using System.Runtime.CompilerServices;

namespace FenveTor.AssetManagement.Settings.Common {
  public class SetChangedEventArgs : EventArgs
  {
  }

  class SimpleSetEditor<SetT> : ISetEditor<SetT>, IDisposable where SetT: new()
  {
    private SetT _set = new SetT();

    #region 1. Interface ISetEditor<SetT>
    event EventHandler<SetChangedEventArgs> ISetEditor<SetT>.setChanged
    {
      add { setChanged += value; }
      remove { setChanged -= value; }
    }
    SetT ISetEditor<SetT>.Set
    {
      get { return _set; }
      // Raised on every assignment, even of the same instance.
      set { _set = value; RaiseSetChanged(); }
    }
    #endregion

    #region 1. Interface IDisposable
    void IDisposable.Dispose()
    {
      GC.SuppressFinalize(this);
    }
    #endregion

    private event EventHandler<SetChangedEventArgs> setChanged;
    private void RaiseSetChanged()
    {
      // The local copy keeps the null check and the call on the same delegate.
      EventHandler<SetChangedEventArgs> copy = setChanged;
      if(copy != null)
        copy( this, new SetChangedEventArgs() );
    }
  }
}
