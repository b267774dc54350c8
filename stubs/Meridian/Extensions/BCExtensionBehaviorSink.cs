// Stand-in for the host API (not the real product): an extension sink that registers itself as a
// system behavior (an entry named after its class, with its GUID) and raises its composer's
// ExtensionRegister / ExtensionUnregister.
using FenveTor.InnoCielo.Interop.AMEdm;
using FenveTor.InnoCielo.Interop.AMOm;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Extensions
{
  public partial class BCExtensionBehaviorSink : BCExtensionSink, IAMRegisterBehavior2, IAMRegisterBehavior
  {
    public BCExtensionBehaviorSink(IBCExtension extension) : base(extension) { }

    static BCEnvironment EnvironmentOf(AMSection section) =>
      new BCRepository(((AMDocumentRepositoryClass)((DAMSection)section).SectionHost).Vault).Environment;

    void IAMRegisterBehavior.RegisterSystemBehaviors(AMSection section) => ((IAMRegisterBehavior2)this).RegisterSystemBehaviors(section);

    void IAMRegisterBehavior2.RegisterSystemBehaviors(AMSection section)
    {
      var name = GetType().Name;
      BCComRef comRef;
      if (!EnvironmentOf(section).UIExtensionRefs.TryGetValue(name, out comRef))
      {
        ((IAMMetaStore2)((DAMSection)section).MetaStore).StandardBehavior(name);
        comRef = EnvironmentOf(section).UIExtensionRefs[name];
      }
      comRef.CLSID = GetType().GUID.ToString("B");
      OnRegisterExtension(comRef);
    }

    void IAMRegisterBehavior2.UnregisterSystemBehaviors(AMSection section)
    {
      var refs = EnvironmentOf(section).UIExtensionRefs;
      BCComRef comRef;
      if (refs.TryGetValue(GetType().Name, out comRef))
      {
        OnUnregisterExtension(comRef);
        refs.Remove(comRef.ID);
      }
    }

    /// <summary>2 when registered, else 0.</summary>
    int IAMRegisterBehavior2.get_RegistrationStatusSystemBehaviors(AMSection section)
    {
      BCComRef comRef;
      return EnvironmentOf(section).UIExtensionRefs.TryGetValue(GetType().Name, out comRef) ? 2 : 0;
    }
  }
}
