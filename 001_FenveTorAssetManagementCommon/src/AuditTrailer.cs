/*
 * Writes audit records about creating and removing document references to the repository's audit
 * trail, which is fetched once in the constructor. If the trail could not be fetched or is already
 * disposed, every record call returns without doing anything. The link and unlink helpers place
 * their arguments into AddRecord's argument slots. Disposing this object also disposes the held
 * trail.
 */
using System;
using System.Collections.Generic;

using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.AssetManagement.Common
{
  public class AuditTrailer : IDisposable
  {
    public enum Action
    {
      CreateReference,
      RemoveReference,
    }

    /// <summary>
    /// Gives the action text stored for each Action value. An Action with no entry here would make
    /// the lookup throw KeyNotFoundException.
    /// </summary>
    static Dictionary<Action, string> ActionStrings = new Dictionary<Action, string>()
    {
      { Action.CreateReference, "AMM Create Reference" },
      { Action.RemoveReference, "AMM Remove Reference" },
    };

    readonly BCAuditTrailer trailer = null;
    
    public AuditTrailer(BCRepository repository)
    {
      if (repository == null)
      {
        throw new ArgumentNullException("repository");
      }
      // Any exception from reading AuditTrail is swallowed and trailer stays null, so auditing is
      // skipped instead of failing construction.
      try
      {
        trailer = repository.AuditTrail;
      }
      catch { }
    }

    /// <summary>
    /// The finalizer passes false, so the held trail is released only through an explicit Dispose.
    /// </summary>
    ~AuditTrailer()
    {
      Dispose(false);
    }

    protected bool Disposed
    {
      get;
      private set;
    }

    #region IDisposable Members

    /// <summary>
    /// Because this is an explicit interface implementation, callers must cast to IDisposable or
    /// use a using block.
    /// </summary>
    void IDisposable.Dispose()
    {
      Dispose(true);
      GC.SuppressFinalize(this);
    }

    #endregion
    
    protected virtual void Dispose(bool disposing)
    {
      if (!this.Disposed)
      {
        if (disposing)
        {
          if (trailer != null && !trailer.IsDisposed)
          {
            trailer.Dispose();
          }
        }
        this.Disposed = true;
      }
    }

    public void AddRecord(Action action, BCDocument actionDocument, object actionArg1 = null, object actionArg2 = null, object actionArg3 = null)
    {
      if (trailer == null || trailer.IsDisposed)
      {
        return;
      }

      trailer.AddRecord(
          actionArg1: actionArg1, actionArg2: actionArg2, actionArg3: actionArg3,
          actionObjectId: actionDocument.ID, actionObjectName: actionDocument.Name, actionObjectPath: actionDocument.Path, actionObjectVersionNr: actionDocument.Versionable.VersionNr,
          action: ActionStrings[action]);
    }

    public void WriteRecord(Action action, BCDocument actionDocument, object actionArg1 = null, object actionArg2 = null, object actionArg3 = null)
    {
      if (trailer == null || trailer.IsDisposed)
      {
        return;
      }

      trailer.WriteRecord(
          actionArg1: actionArg1, actionArg2: actionArg2, actionArg3: actionArg3,
          actionObjectId: actionDocument.ID, actionObjectName: actionDocument.Name, actionObjectPath: actionDocument.Path, actionObjectVersionNr: actionDocument.Versionable.VersionNr,
          action: ActionStrings[action]);
    }

    /// <summary>
    /// A CreateReference record stores the target id in arg1, the reference type name in arg2 and
    /// the reference id in arg3.
    /// </summary>
    public void AddLinkAuditRecord(BCDocument source, string docRefTypeName, string targetId, string referenceId)
    {
      AddRecord(
        action: Action.CreateReference,
        actionDocument: source,
        actionArg1: targetId,
        actionArg2: docRefTypeName,
        actionArg3: referenceId
        );
    }

    /// <summary>
    /// Unlink records carry no type name, so the reference id goes in arg2 and arg3 stays null.
    /// </summary>
    public void AddUnlinkAuditRecord(BCDocument source, string targetId, string referenceId)
    {
      AddRecord(
        action: Action.RemoveReference,
        actionDocument: source,
        actionArg1: targetId,
        actionArg2: referenceId
        );
    }
  }
}
