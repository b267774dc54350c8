// Stand-in for the host's COM object model (not the real product): loads environment files into a vault,
// which the stand-in does not do.
using System;

namespace FenveTor.InnoCielo.Interop.AMPersistEnv
{
  public class AMEnvironmentUIClass : AMEnvironmentUI
  {
    public void Load(string fileName)
    {
      throw new NotSupportedException("Not in the stand-in: environment files.");
    }

    public void ReCreateEnvironmentInVault(object repository)
    {
      throw new NotSupportedException("Not in the stand-in: environment files.");
    }
  }
}
