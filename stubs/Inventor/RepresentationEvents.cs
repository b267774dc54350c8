// Stand-in for the Inventor interop assembly (not the real thing): the sink interfaces that 007's
// RepresentationEventsSink_SinkHelper and IRxUserInputEvents_SinkHelper implement, and the
// delegates they call, with the signatures those helpers use.
namespace Inventor
{
    /// <summary>
    /// This interface has no Guid attribute, unlike the interop interface, which carries its
    /// dispinterface id. Its typeof GUID is therefore one the runtime generates for the type.
    /// </summary>
    public interface RepresentationEventsSink
    {
        void OnDelete(_Document document, object objectIdentifier, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode);
        void OnNewDesignViewRepresentation(_AssemblyDocument assemblyDocument, DesignViewRepresentation designViewRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode);
        void OnActivateDesignViewRepresentation(_AssemblyDocument assemblyDocument, DesignViewRepresentation designViewRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode);
        void OnNewDesignView(_Document document, DesignViewRepresentation designViewRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode);
        void OnActivateDesignView(_Document document, DesignViewRepresentation designViewRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode);
        void OnNewPositionalRepresentation(_AssemblyDocument assemblyDocument, PositionalRepresentation positionalRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode);
        void OnActivatePositionalRepresentation(_AssemblyDocument assemblyDocument, PositionalRepresentation positionalRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode);
        void OnNewLevelOfDetailRepresentation(_Document document, LevelOfDetailRepresentation levelOfDetailRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode);
        void OnActivateLevelOfDetailRepresentation(_Document document, LevelOfDetailRepresentation levelOfDetailRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode);
    }

    public delegate void RepresentationEventsSink_OnDeleteEventHandler(_Document document, object objectIdentifier, EventTimingEnum beforeOrAfter, NameValueMap context, out HandlingCodeEnum handlingCode);
    public delegate void RepresentationEventsSink_OnNewDesignViewRepresentationEventHandler(_AssemblyDocument assemblyDocument, DesignViewRepresentation designViewRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, out HandlingCodeEnum handlingCode);
    public delegate void RepresentationEventsSink_OnActivateDesignViewRepresentationEventHandler(_AssemblyDocument assemblyDocument, DesignViewRepresentation designViewRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, out HandlingCodeEnum handlingCode);
    public delegate void RepresentationEventsSink_OnNewDesignViewEventHandler(_Document document, DesignViewRepresentation designViewRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, out HandlingCodeEnum handlingCode);
    public delegate void RepresentationEventsSink_OnActivateDesignViewEventHandler(_Document document, DesignViewRepresentation designViewRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, out HandlingCodeEnum handlingCode);
    public delegate void RepresentationEventsSink_OnNewPositionalRepresentationEventHandler(_AssemblyDocument assemblyDocument, PositionalRepresentation positionalRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, out HandlingCodeEnum handlingCode);
    public delegate void RepresentationEventsSink_OnActivatePositionalRepresentationEventHandler(_AssemblyDocument assemblyDocument, PositionalRepresentation positionalRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, out HandlingCodeEnum handlingCode);
    public delegate void RepresentationEventsSink_OnNewLevelOfDetailRepresentationEventHandler(_Document document, LevelOfDetailRepresentation levelOfDetailRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, out HandlingCodeEnum handlingCode);
    public delegate void RepresentationEventsSink_OnActivateLevelOfDetailRepresentationEventHandler(_Document document, LevelOfDetailRepresentation levelOfDetailRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, out HandlingCodeEnum handlingCode);

    /// <summary>
    /// This interface also has no Guid attribute. Only the two command methods that the helper
    /// implements are declared.
    /// </summary>
    public interface IRxUserInputEvents
    {
        void OnStartCommand(CommandIDEnum CommandID);
        void OnStopCommand(CommandIDEnum CommandID);
    }

    public delegate void IRxUserInputEvents_OnStartCommandEventHandler(CommandIDEnum CommandID);
    public delegate void IRxUserInputEvents_OnStopCommandEventHandler(CommandIDEnum CommandID);
}
