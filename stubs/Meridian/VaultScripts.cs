// Stand-in for the host's vault server (not the real product): the server scripts of the vault that
// the suite evaluates by name. Each answers a constant (Value, as Type) or the value of a property of
// the client's current object (Property, a full name such as Set.Name).
using System.Collections.Generic;
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class Vault
  {
    [XmlElement("Script")] public List<VaultScript> Scripts = new List<VaultScript>();
  }

  public class VaultScript
  {
    [XmlAttribute] public string Name;
    /// <summary>Boolean or String (the default).</summary>
    [XmlAttribute] public string Type = "String";
    [XmlAttribute] public string Value;
    [XmlAttribute] public string Property;

    internal object Evaluate(Server.BCFSObject currentObject)
    {
      var value = Property == null ? Value
        : currentObject == null ? null : System.Convert.ToString(currentObject.Repository.PropertyValue(currentObject.Data, Property));
      return Type == "Boolean" ? (object)bool.Parse(value) : string.IsNullOrEmpty(value) ? null : value;
    }
  }
}
