// Stand-in for the host's COM object model (not the real product): files kept in the vault, which the stand-in
// offers through its .NET API (BCFileInVault) only.
using System;

namespace FenveTor.InnoCielo.Interop.AMUI
{
  public class AMFileInVaultClass : AMFileInVault
  {
    public void Init(object repository, object services)
    {
    }

    public void ReadFromVault(string name, out string localPath)
    {
      throw new NotSupportedException("Not in the stand-in: vault files through COM.");
    }

    public void WriteToVault(string filePath, string name)
    {
      throw new NotSupportedException("Not in the stand-in: vault files through COM.");
    }
  }
}
