// Stand-in for the publishing server's client library (not the real product): the entry point that
// hands out one client per service area of the server at a URL, and the helpers the callers use.
using System;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using FenveTor.EnterpriseService.Client.Services;

namespace FenveTor.EnterpriseService.Client
{
  public interface IRepositoryService
  {
    ConfigurationService ConfigurationService { get; }
    CollectionsService CollectionsService { get; }
  }

  public class ServiceHelper : IRepositoryService
  {
    public ServiceHelper(string url, string userName, string password)
    {
      ConfigurationService = new ConfigurationService(url, userName);
      PublishingConfigurationService = new PublishingConfigurationService(url, userName);
      PublishingQueueService = new PublishingQueueService(url, userName);
      RenditionService = new RenditionService(url, userName);
      ExplorerConfigurationService = new ExplorerConfigurationService(url, userName);
      CollectionsService = new CollectionsService(url, userName);
      ExportPackageService = new ExportPackageService(url, userName);
      ImportPackageService = new ImportPackageService(url, userName);
      UserManagementService = new UserManagementService(url, userName);
      Meridian360Service = new Meridian360Service(url, userName);
    }

    public ConfigurationService ConfigurationService { get; private set; }
    public PublishingConfigurationService PublishingConfigurationService { get; private set; }
    public PublishingQueueService PublishingQueueService { get; private set; }
    public RenditionService RenditionService { get; private set; }
    public ExplorerConfigurationService ExplorerConfigurationService { get; private set; }
    public CollectionsService CollectionsService { get; private set; }
    public ExportPackageService ExportPackageService { get; private set; }
    public ImportPackageService ImportPackageService { get; private set; }
    public UserManagementService UserManagementService { get; private set; }
    public Meridian360Service Meridian360Service { get; private set; }
  }
}

namespace FenveTor.EnterpriseService.Contracts
{
  /// <summary>Keeps a password unreadable at a glance. The stand-in's own form (not the product's):
  /// a text it did not write fails with CryptographicException.</summary>
  public static class CryptoUtil
  {
    const string Mark = "es1:";

    public static string Encrypt(string text)
    {
      return string.IsNullOrEmpty(text) ? text : Mark + Convert.ToBase64String(Encoding.UTF8.GetBytes(text));
    }

    public static string Decrypt(string text)
    {
      if (string.IsNullOrEmpty(text)) return text;
      if (!text.StartsWith(Mark, StringComparison.Ordinal)) throw new CryptographicException("The text is not an encrypted password.");
      try { return Encoding.UTF8.GetString(Convert.FromBase64String(text.Substring(Mark.Length))); }
      catch (FormatException x) { throw new CryptographicException(x.Message, x); }
    }
  }

  public static class MachineName
  {
    /// <summary>Whether two names (or addresses) are one machine: this machine under any of its names,
    /// or equal names; ignoreDomain compares the host part only.</summary>
    public static bool IsSameMachine(string first, string second, bool ignoreDomain)
    {
      if (string.IsNullOrEmpty(first) || string.IsNullOrEmpty(second)) return false;
      return string.Equals(Normal(first, ignoreDomain), Normal(second, ignoreDomain), StringComparison.OrdinalIgnoreCase);
    }

    static string Normal(string name, bool ignoreDomain)
    {
      var local = new[] { ".", "localhost", "127.0.0.1", "::1", Environment.MachineName, Dns.GetHostName() };
      if (local.Contains(name, StringComparer.OrdinalIgnoreCase)) return Environment.MachineName;
      return ignoreDomain && name.IndexOf('.') > 0 && !IPAddress.TryParse(name, out _) ? name.Substring(0, name.IndexOf('.')) : name;
    }
  }
}
