// Stand-in for the host API (not the real product): the vault's audit trail.
using System;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCAuditTrailer : IDisposable
  {
    readonly BCRepository repository;

    public BCAuditTrailer(BCRepository repository)
    {
      this.repository = repository;
    }

    /// <summary>Adds a record to the trail; the stand-in keeps it at once, as WriteRecord does.</summary>
    public void AddRecord(string action, string actionObjectId = null, string actionObjectName = null, string actionObjectPath = null,
      int actionObjectVersionNr = 0, object actionArg1 = null, object actionArg2 = null, object actionArg3 = null)
    {
      WriteRecord(action, actionArg1, actionArg2, actionArg3, actionObjectId, actionObjectName, actionObjectPath, actionObjectVersionNr);
    }

    public void WriteRecord(string action, object actionArg1 = null, object actionArg2 = null, object actionArg3 = null,
      string actionObjectId = null, string actionObjectName = null, string actionObjectPath = null, int actionObjectVersionNr = 0)
    {
      if (IsDisposed)
      {
        throw new ObjectDisposedException(nameof(BCAuditTrailer));
      }
      repository.Vault.AuditTrail.Add(new VaultAuditRecord
      {
        Time = DateTime.Now,
        User = repository.Vault.User,
        Action = action,
        ObjectId = actionObjectId,
        ObjectName = actionObjectName,
        ObjectPath = actionObjectPath,
        ObjectVersion = actionObjectVersionNr,
        Arg1 = actionArg1?.ToString(),
        Arg2 = actionArg2?.ToString(),
        Arg3 = actionArg3?.ToString(),
      });
    }

    public bool IsDisposed { get; private set; }

    public void Dispose()
    {
      IsDisposed = true;
    }
  }
}
