// Stand-in for the host API (not the real product): the vault's objects as the API hands them out.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public abstract partial class BCObject : IDisposable
  {
    protected BCObject(BCRepository repository)
    {
      Repository = repository;
    }

    public BCRepository Repository { get; private set; }

    public bool IsDisposed { get; private set; }

    public void Dispose()
    {
      IsDisposed = true;
    }
  }

  public abstract partial class BCFSObject : BCObject
  {
    internal readonly VaultObject Data;

    protected BCFSObject(BCRepository repository, VaultObject data) : base(repository)
    {
      Data = data;
    }

    public string ID => Data.Id;
    public string Name => Data.Name;
    public string DisplayName => Data.Name;

    /// <summary>The path from the vault root, with backslashes: \Folder\Sub\Name.</summary>
    public string Path
    {
      get
      {
        var path = "\\" + Data.Name;
        for (var parent = Repository.Vault.Folders.FirstOrDefault(f => f.Id == Data.Parent); parent != null;
             parent = Repository.Vault.Folders.FirstOrDefault(f => f.Id == parent.Parent))
        {
          path = "\\" + parent.Name + path;
        }
        return path;
      }
    }
  }

  public partial class BCFolder : BCFSObject
  {
    public BCFolder(BCRepository repository, VaultObject data) : base(repository, data) { }
  }

  public partial class BCDocument : BCFSObject
  {
    public BCDocument(BCRepository repository, VaultObject data) : base(repository, data)
    {
      Versionable = new BCVersionable(this);
    }

    public BCVersionable Versionable { get; private set; }
  }

  public partial class BCVersionable
  {
    readonly BCDocument document;

    internal BCVersionable(BCDocument document)
    {
      this.document = document;
    }

    public int VersionNr { get => document.Data.Version; set => document.Data.Version = value; }
  }

  public partial class BCDocumentType : BCObject
  {
    internal readonly VaultType Data;

    public BCDocumentType(BCRepository repository, VaultType data) : base(repository) { Data = data; }

    public string ID => Data.Id ?? Data.Name;
    public string Name => Data.Name;
    public string DisplayName => Data.DisplayName ?? Data.Name;
  }

  public partial class BCDocRefType : BCObject
  {
    internal readonly VaultType Data;

    public BCDocRefType(BCRepository repository, VaultType data) : base(repository) { Data = data; }

    public string ID => Data.Id ?? Data.Name;
    public string Name => Data.Name;
    public string DisplayName => Data.DisplayName ?? Data.Name;
  }

  public partial class BCPropertyDef : BCObject
  {
    internal readonly VaultPropertyDef Data;

    public BCPropertyDef(BCRepository repository, VaultPropertySet set, VaultPropertyDef data) : base(repository)
    {
      Data = data;
      SetName = set.Name;
    }

    internal string SetName { get; private set; }
    public string Name => Data.Name;
    public string FullName => SetName + "." + Data.Name;
    public string DisplayName { get => Data.DisplayName ?? Data.Name; set => Data.DisplayName = value; }
  }

  /// <summary>A list of API objects; disposing it disposes nothing else.</summary>
  public partial class BCCollectionBase<T> : IEnumerable<T>, IDisposable
  {
    protected readonly List<T> Items;

    public BCCollectionBase(IEnumerable<T> items)
    {
      Items = items.ToList();
    }

    public int Count => Items.Count;

    public T this[int index] => Items[index];

    public IEnumerator<T> GetEnumerator() => Items.GetEnumerator();

    IEnumerator IEnumerable.GetEnumerator() => Items.GetEnumerator();

    public bool IsDisposed { get; private set; }

    public void Dispose()
    {
      IsDisposed = true;
    }
  }
}
