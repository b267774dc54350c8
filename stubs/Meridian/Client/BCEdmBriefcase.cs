// Stand-in for the host's client API (not the real product): a briefcase of the vault. Documents added with
// CheckOut are locked in the briefcase under the lock name given.
using System;
using System.Collections.Generic;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Client
{
  [Flags]
  public enum BriefcaseAddFlags
  {
    None = 0,
    Content = 2,
    References = 4,
    ReferencedDocuments = 8,
    Recursive = 16,
    CheckOut = 64,
  }

  public partial class BCEdmBriefcase : IDisposable
  {
    readonly BCRepository repository;

    public BCEdmBriefcase(BCRepository repository, object services, string name)
    {
      this.repository = repository;
      Name = name;
    }

    public string Name { get; private set; }

    /// <summary>The IDs of the documents in the briefcase.</summary>
    public List<string> Documents { get; } = new List<string>();

    public void AddDocument(string documentId, BriefcaseAddFlags flags, string lockName)
    {
      var document = (BCDocument)repository.GetFSObject(documentId);
      Documents.Add(document.ID);
      if ((flags & BriefcaseAddFlags.CheckOut) != 0)
      {
        if (!string.IsNullOrEmpty(document.LockID))
        {
          throw new MeridianException("The document is locked by " + document.LockID);
        }
        document.LockID = lockName;
        repository.Commit();
      }
    }

    public void Dispose() { }
  }
}
