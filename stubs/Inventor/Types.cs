// Stand-in for the Inventor interop assembly (not the real thing). 007_Inventor only names these
// types in its declarations and calls nothing on them, so the interfaces are empty and the enums
// have no members.
namespace Inventor
{
    public interface AnnotationPlane { }
    public interface AnnotationPlaneDefinition { }
    public interface Application { }
    public interface AttributeSets { }
    public interface CommandBar { }
    public interface ComponentDefinition { }
    public interface ComponentOccurrence { }
    public interface ContentFamily { }
    public interface ContentQuery { }
    public interface DesignViewRepresentation { }
    public interface ExpressionLimits { }
    public interface FeatureControlFrame { }
    public interface FeatureControlFrameRows { }
    public interface FeatureControlFrameStyle { }
    public interface GeometryIntent { }
    public interface Layer { }
    public interface Leader { }
    public interface LeaderStyle { }
    public interface LevelOfDetailRepresentation { }
    public interface MidSurfaceThickness { }
    public interface MiniToolbar { }
    public interface MiniToolbarButton { }
    public interface MiniToolbarCheckBox { }
    public interface MiniToolbarObject { }
    public interface ModelAnnotation { }
    public interface ModelAnnotationText { }
    public interface ModelDimensionDefinition { }
    public interface ModelHoleThreadNoteDefinition { }
    public interface ModelLeader { }
    public interface ModelLeaderNode { }
    public interface MoveFaceDefinition { }
    public interface NameValueMap { }
    public interface ObjectCollection { }
    public interface ObjectDefaultsStyle { }
    public interface OrdinateDimension { }
    public interface OrdinateDimensionSet { }
    public interface OutOfProcessInventorServer { }
    public interface Parameter { }
    public interface PartFeature { }
    public interface Point { }
    public interface Point2d { }
    public interface PositionalRepresentation { }
    public interface Sketch { }
    public interface Sketch3D { }
    public interface SketchLine { }
    public interface SketchLine3D { }
    public interface SketchPoint { }
    public interface SketchPoint3D { }
    public interface _AssemblyDocument { }
    public interface _Document { }
    public interface ContentQuerySink_Event { }
    public interface MiniToolbarButtonSink_Event { }
    public interface MiniToolbarCheckBoxSink_Event { }
    public interface MiniToolbarSink_Event { }

    /// <summary>
    /// Unlike the interop enums, which declare named constants, these declare none, so any value of
    /// them shows only as its number.
    /// </summary>
    public enum ArrowheadTypeEnum { }
    public enum CommandIDEnum { }
    public enum DimensionTypeEnum { }
    public enum EventTimingEnum { }
    public enum HandlingCodeEnum { }
    public enum HealthStatusEnum { }
    public enum ObjectTypeEnum { }
    public enum ValueTypeEnum { }
}

// 007 only imports this namespace; one type keeps it in the assembly.
namespace stdole
{
    /// <summary>
    /// The stdole interop assembly declares public OLE types such as IPictureDisp and StdFont; this
    /// namespace holds only this internal marker.
    /// </summary>
    internal static class NamespaceMarker { }
}
