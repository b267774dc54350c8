// Stand-in for the host API (not the real product): the host's base exception.
using System;
using System.Runtime.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  [Serializable]
  public class MeridianException : Exception
  {
    public MeridianException() { }
    public MeridianException(string message) : base(message) { }
    public MeridianException(string message, Exception innerException) : base(message, innerException) { }
    protected MeridianException(SerializationInfo info, StreamingContext context) : base(info, context) { }
  }
}
