// Stand-in for the host scripting API (not the real product): the script objects of the current object —
// its document or folder, the vault, the user — and the vault's script functions with arguments.
using System;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSMetadata
  {
    public BCRepository Repository => Services.Repository;

    /// <summary>The object the scripts work on (the host's document or folder).</summary>
    public object CurrentObject => Host?.CurrentObject;

    public BCSDocument Document => CurrentObject is BCDocument d ? new BCSDocument(Repository, d.ID) : null;

    public BCSFolder Folder => CurrentObject is BCFolder f ? new BCSFolder(Repository, f.ID) : Document?.ParentFolder;

    public BCSVault Vault => new BCSVault(Repository);

    public BCSUser User => new BCSUser(Repository, Repository.Vault.User);

    public BCSTable GetTable(string name) => Vault.Table(name);

    /// <summary>Runs the vault's script function with the arguments (one value or an array).</summary>
    public object EvaluateScriptExpression(string expression, object arguments)
    {
      return VaultScripts.Evaluate(Repository, Document, expression, arguments);
    }
  }
}
