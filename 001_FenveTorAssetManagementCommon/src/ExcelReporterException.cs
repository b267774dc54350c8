/*
 * More specific exception for Excel reporting failures. Handlers that catch
 * AssetManagementException also catch it.
 */
using System;

namespace FenveTor.AssetManagement.Common
{
  [Serializable]
  public class ExcelReporterException : AssetManagementException
  {
    public ExcelReporterException()
    {
    }

    public ExcelReporterException(string message) : base(message)
    {
    }

    public ExcelReporterException(string message, Exception innerException) : base(message, innerException)
    {
    }
  }
}
