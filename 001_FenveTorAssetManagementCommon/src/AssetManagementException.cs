/*
 * Exception type for asset management errors, derived from MeridianException, with the usual
 * empty, message, and message-plus-inner-exception constructors.
 */
using System;

using FenveTor.InnoCielo.Meridian;

namespace FenveTor.AssetManagement.Common
{
  [Serializable]
  public class AssetManagementException : MeridianException
  {
    public AssetManagementException()
    {
    }

    public AssetManagementException(string message) : base(message)
    {
    }

    public AssetManagementException(string message, Exception innerException) : base(message, innerException)
    {
    }
  }
}
