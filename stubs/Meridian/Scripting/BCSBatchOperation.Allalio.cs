// Stand-in for the host scripting API (not the real product): a command over a batch of documents — its
// size, the place of the current document in it, arguments kept over the batch, the details printed and
// the documents that failed.
using System.Collections.Generic;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSBatchOperation
  {
    public int BatchSize { get; set; } = 1;
    public bool IsFirstInBatch { get; set; } = true;
    public bool IsLastInBatch { get; set; } = true;

    /// <summary>Values kept from one document of the batch to the next, by name.</summary>
    public BCSArguments Arguments { get; } = new BCSArguments(new Vault());

    /// <summary>The lines printed to the batch's details.</summary>
    public List<string> Details { get; } = new List<string>();

    /// <summary>The reasons the documents failed for, in order.</summary>
    public List<string> Failures { get; } = new List<string>();

    public void PrintDetails(string text) => Details.Add(text);

    /// <summary>Marks the current document as failed (skipped) with the reason.</summary>
    public void FailCurrent(string reason = null) => Failures.Add(reason ?? "");
  }
}
