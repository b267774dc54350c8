// Stand-in for the host API (not the real product): the kinds of property values.
namespace FenveTor.InnoCielo.Meridian.Server
{
  [System.Flags]
  public enum PropertyValueKind
  {
    String = 0,
    Text = String,
    bmPropValInteger = 1,
    bmPropValLong = 2,
    bmPropValLongLong = 3,
    bmPropValFloat = 4,
    bmPropValDouble = 5,
    bmPropValCurrency = 6,
    bmPropValDate = 7,
    DateTime = bmPropValDate,
    bmPropValBool = 8,
    Boolean = bmPropValBool,
    Number = bmPropValDouble,
    Timestamp = DateTime,
    ListString = List | String,
    List = 0x100,
  }
}
