// Stand-in for the LumiSoft.Net mail library (not the real library): the addresses of a header.
using MimeKit;

namespace LumiSoft.Net.Mime
{
  public class AddressList
  {
    readonly InternetAddressList addresses;

    internal AddressList(InternetAddressList addresses)
    {
      this.addresses = addresses;
    }

    public int Count
    {
      get { return addresses.Count; }
    }

    /// <summary>The addresses as a header shows them, comma separated.</summary>
    public string ToAddressListString()
    {
      return addresses.ToString();
    }
  }
}
