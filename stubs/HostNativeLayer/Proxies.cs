// Stand-in for the host's managed proxy classes, exceptions and conversion parameter that 001_DB and
// 008_part use and do not define. Each proxy holds the native pointer it is given and whether it owns
// it; a proxy built from the pointer alone owns it, as 001's FabricationAncillaryUsageProxy(X*) does.
// getNativeObjectAs* hands the pointer back (008's writers store it as a 64-bit value).
using System;

/// <summary>How a converter treats a null managed argument; 001 reads "allow null" as AllowNull, 008 as
/// ManagedToNativeOption_IgnoreNullArg, one value under two names.</summary>
public enum ManagedProxyToNativeOption
{
  ManagedToNativeOption_ThrowOnNullArg = 0,
  ManagedToNativeOption_IgnoreNullArg = 1,
  AllowNull = ManagedToNativeOption_IgnoreNullArg,
}

/// <summary>The argument a managed-to-native conversion is made for, and its null option.</summary>
public class ManagedProxyToNativeParameter
{
  public ManagedProxyToNativeParameter(string argName, ManagedProxyToNativeOption option)
  {
    ArgName = argName;
    Option = option;
  }

  public string ArgName { get; }
  public ManagedProxyToNativeOption Option { get; }

  public override string ToString()
  {
    return "Argument '" + ArgName + "' (" + Option + ")";
  }
}

namespace Autodesk.Revit.Exceptions
{
  /// <summary>Thrown when a proxy's native object is gone (the host's validate* checks).</summary>
  public class InvalidNativeObjectException : InvalidOperationException
  {
    public InvalidNativeObjectException(string message) : base(message) { }
  }
}

namespace Autodesk.Revit.Proxy.Exceptions
{
  /// <summary>Where in the host's source an exception was raised.</summary>
  public class FunctionIdProxy
  {
    public FunctionIdProxy(string file, int line, string function) { }
  }

  public class ArgumentNullExceptionProxy : ArgumentNullException
  {
    public ArgumentNullExceptionProxy(FunctionIdProxy functionId, string argName) : this(functionId, argName, null) { }

    public ArgumentNullExceptionProxy(FunctionIdProxy functionId, string argName, string message)
      : base(argName, message ?? "Value cannot be null.")
    {
    }
  }
}

namespace Autodesk.Revit.Proxy.Common
{
  /// <summary>Common base of the stand-in proxies: the native pointer and the owned flag.</summary>
  public abstract unsafe class NativeProxy : IDisposable
  {
    protected void* m_pNativeObject;

    protected NativeProxy() { }

    protected NativeProxy(void* nativeObject, bool owned)
    {
      m_pNativeObject = nativeObject;
      IsOwned = owned;
    }

    public bool IsOwned { get; private set; }
    public bool IsReadOnly { get; private set; }

    public void SetReadOnlyInternal(bool readOnly)
    {
      IsReadOnly = readOnly;
    }

    protected virtual void Dispose(bool disposing)
    {
      m_pNativeObject = null;
      IsOwned = false;
    }

    public void Dispose()
    {
      Dispose(true);
      GC.SuppressFinalize(this);
    }
  }
}

namespace Autodesk.Revit.Proxy.DB
{
  using Autodesk.Revit.Proxy.Common;

  public unsafe class ElementProxy : NativeProxy
  {
    public ElementProxy() { }
    public ElementProxy(Element* o, bool owned = true) : base(o, owned) { }
    public Element* getNativeObjectAsElement() { return (Element*)m_pNativeObject; }
  }

  public unsafe class MEPCurveTypeProxy : ElementProxy
  {
    public MEPCurveTypeProxy(AbsCurveType* o, bool owned = true) : base((Element*)o, owned) { }
  }

  public unsafe class ConnectorProxy : NativeProxy
  {
    public ConnectorProxy(Connector* o, bool owned = true) : base(o, owned) { }
    public Connector* getNativeObjectAsConnector() { return (Connector*)m_pNativeObject; }
  }

  public unsafe class FabricationConfigurationProxy : NativeProxy
  {
    public FabricationConfigurationProxy(FabricationConfiguration* o, bool owned = true) : base(o, owned) { }
  }

  public unsafe class FabricationConfigurationInfoProxy : NativeProxy
  {
    public FabricationConfigurationInfoProxy(FabricationConfigurationInfo* o, bool owned = true) : base(o, owned) { }
    public FabricationConfigurationInfo* getNativeObjectAsFabricationConfigurationInfo() { return (FabricationConfigurationInfo*)m_pNativeObject; }
  }

  public unsafe class FabricationDimensionDefinitionProxy : NativeProxy
  {
    public FabricationDimensionDefinitionProxy(FabricationDim* o, bool owned = true) : base(o, owned) { }
    public FabricationDim* getNativeObjectAsFabricationDim() { return (FabricationDim*)m_pNativeObject; }
  }

  public unsafe class FabricationHostedInfoProxy : NativeProxy
  {
    public FabricationHostedInfoProxy(FabricationHostedInfo* o, bool owned = true) : base(o, owned) { }
  }

  public unsafe class FabricationItemFileProxy : NativeProxy
  {
    public FabricationItemFileProxy(FabricationItemFile* o, bool owned = true) : base(o, owned) { }
    public FabricationItemFile* getNativeObjectAsFabricationItemFile() { return (FabricationItemFile*)m_pNativeObject; }
  }

  public unsafe class FabricationItemFolderProxy : NativeProxy
  {
    public FabricationItemFolderProxy(FabricationItemFolder* o, bool owned = true) : base(o, owned) { }
  }

  public unsafe class FabricationPartProxy : NativeProxy
  {
    public FabricationPartProxy(FabricationPart* o, bool owned = true) : base(o, owned) { }
    public FabricationPart* getNativeObjectAsFabricationPart() { return (FabricationPart*)m_pNativeObject; }
  }

  public unsafe class FabricationPartRouteEndProxy : NativeProxy
  {
    public FabricationPartRouteEndProxy(FabricationPartRouteEnd* o, bool owned = true) : base(o, owned) { }
    public FabricationPartRouteEnd* getNativeObjectAsFabricationPartRouteEnd() { return (FabricationPartRouteEnd*)m_pNativeObject; }
  }

  public unsafe class FabricationPartSizeMapProxy : NativeProxy
  {
    public FabricationPartSizeMapProxy(FabricationPartSizeMap* o, bool owned = true) : base(o, owned) { }
    public FabricationPartSizeMap* getNativeObjectAsFabricationPartSizeMap() { return (FabricationPartSizeMap*)m_pNativeObject; }
  }

  public unsafe class FabricationPartTypeProxy : NativeProxy
  {
    public FabricationPartTypeProxy(FabricationPartType* o, bool owned = true) : base(o, owned) { }
    public FabricationPartType* getNativeObjectAsFabricationPartType() { return (FabricationPartType*)m_pNativeObject; }
  }

  public unsafe class FabricationRodInfoProxy : NativeProxy
  {
    public FabricationRodInfoProxy(FabricationRodInfo* o, bool owned = true) : base(o, owned) { }
  }

  public unsafe class FabricationSaveJobOptionsProxy : NativeProxy
  {
    public FabricationSaveJobOptionsProxy(FabricationSaveJobOptions* o, bool owned = true) : base(o, owned) { }
    public FabricationSaveJobOptions* getNativeObjectAsFabricationSaveJobOptions() { return (FabricationSaveJobOptions*)m_pNativeObject; }
  }

  public unsafe class FabricationServiceProxy : NativeProxy
  {
    public FabricationServiceProxy(FabricationService* o, bool owned = true) : base(o, owned) { }
    public FabricationService* getNativeObjectAsFabricationService() { return (FabricationService*)m_pNativeObject; }
  }

  public unsafe class FabricationServiceButtonProxy : NativeProxy
  {
    public FabricationServiceButtonProxy(FabricationServiceButton* o, bool owned = true) : base(o, owned) { }
    public FabricationServiceButton* getNativeObjectAsFabricationServiceButton() { return (FabricationServiceButton*)m_pNativeObject; }
  }

  public unsafe class FabricationVersionInfoProxy : NativeProxy
  {
    public FabricationVersionInfoProxy(FabricationVersionInfo* o, bool owned = true) : base(o, owned) { }
  }

  public class ColorProxy
  {
    private readonly uint m_color;

    public ColorProxy(uint color) { m_color = color; }
    public uint getAColor() { return m_color; }
  }

  public unsafe class FaceProxy : NativeProxy
  {
    public FaceProxy(GFace* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsConstGFace() { return (long)m_pNativeObject; }
  }

  public unsafe class GeometryObjectProxy : NativeProxy
  {
    public GeometryObjectProxy(GNode* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsConstGNode() { return (long)m_pNativeObject; }
  }

  public unsafe class GeometryElementProxy : NativeProxy
  {
    public GeometryElementProxy(GRep* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsConstGRep() { return (long)m_pNativeObject; }
  }

  public unsafe class HostObjectProxy : NativeProxy
  {
    public HostObjectProxy(HostObj* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsHostObj() { return (long)m_pNativeObject; }
  }

  public unsafe class PlaneProxy : NativeProxy
  {
    public PlaneProxy(Plane* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsPlane() { return (long)m_pNativeObject; }
  }

  public unsafe class RoofBaseProxy : NativeProxy
  {
    public RoofBaseProxy(RoofBase* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsRoofBase() { return (long)m_pNativeObject; }
  }

  public unsafe class SpatialElementProxy : NativeProxy
  {
    public SpatialElementProxy(RoomElem* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsRoomElem() { return (long)m_pNativeObject; }
  }

  public unsafe class SpatialElementBoundaryOptionsProxy : NativeProxy
  {
    public SpatialElementBoundaryOptionsProxy(SpatialElementBoundaryOptions* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsSpatialElementBoundaryOptions() { return (long)m_pNativeObject; }
  }

  public unsafe class TransformProxy : NativeProxy
  {
    public TransformProxy(Trf* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsTrf() { return (long)m_pNativeObject; }
  }

  public unsafe class WallProxy : NativeProxy
  {
    public WallProxy(VWall* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsVWall() { return (long)m_pNativeObject; }
  }
}

namespace Autodesk.Revit.Proxy.DB.Electrical
{
  using Autodesk.Revit.Proxy.Common;

  public unsafe class CableTrayConduitBaseProxy : ElementProxy
  {
    public CableTrayConduitBaseProxy(CableTrayConduitBase* o, bool owned = true) : base((Element*)o, owned) { }
  }

  public unsafe class CableTrayConduitRunBaseProxy : ElementProxy
  {
    public CableTrayConduitRunBaseProxy(CableTrayConduitRunBase* o, bool owned = true) : base((Element*)o, owned) { }
  }

  public unsafe class DistributionSysTypeProxy : NativeProxy
  {
    public DistributionSysTypeProxy(RbsDistributionSysType* o, bool owned = true) : base(o, owned) { }
    public RbsDistributionSysType* getNativeObjectAsRbsDistributionSysType() { return (RbsDistributionSysType*)m_pNativeObject; }
  }

  public unsafe class ElectricalEquipmentProxy : ElementProxy
  {
    public ElectricalEquipmentProxy(ElectricalEquipment* o, bool owned = true) : base((Element*)o, owned) { }
  }

  public unsafe class ElectricalLoadClassificationProxy : ElementProxy
  {
    public ElectricalLoadClassificationProxy(ElectricalLoadClassification* o, bool owned = true) : base((Element*)o, owned) { }
  }
}

namespace Autodesk.Revit.Proxy.DB.Fabrication
{
  using Autodesk.Revit.Proxy.Common;

  public unsafe class ReloadSwapOutInfoProxy : NativeProxy
  {
    public ReloadSwapOutInfoProxy(ReloadSwapOutInfo* o, bool owned = true) : base(o, owned) { }
  }
}

namespace Autodesk.Revit.Proxy.DB.ExtensibleStorage
{
  using Autodesk.Revit.Proxy.Common;

  public unsafe class SchemaProxy : NativeProxy
  {
    public SchemaProxy(ESSchema* o, bool owned = true) : base(o, owned) { }
    public ESSchema* getNativeObjectAsESSchema() { return (ESSchema*)m_pNativeObject; }
  }
}

namespace Autodesk.Revit.Proxy.DB.Plumbing
{
  using Autodesk.Revit.Proxy.Common;

  public unsafe class PipeFittingAndAccessoryPressureDropDataProxy : NativeProxy
  {
    public PipeFittingAndAccessoryPressureDropDataProxy(PipeFittingAndAccessoryPressureDropData* o, bool owned = true) : base(o, owned) { }
    public PipeFittingAndAccessoryPressureDropData* getNativeObjectAsPipeFittingAndAccessoryPressureDropData() { return (PipeFittingAndAccessoryPressureDropData*)m_pNativeObject; }
  }

  public unsafe class PipePlumbingFixtureFlowDataProxy : NativeProxy
  {
    public PipePlumbingFixtureFlowDataProxy(PipePlumbingFixtureFlowData* o, bool owned = true) : base(o, owned) { }
    public PipePlumbingFixtureFlowData* getNativeObjectAsPipePlumbingFixtureFlowData() { return (PipePlumbingFixtureFlowData*)m_pNativeObject; }
  }

  public unsafe class PipePressureDropDataProxy : NativeProxy
  {
    public PipePressureDropDataProxy(PipePressureDropData* o, bool owned = true) : base(o, owned) { }
  }

  /// <summary>Registers the host's pipe server bridges; create() records the registration.</summary>
  public static class IPipeFittingAndAccessoryPressureDropServerBridgeCreator
  {
    public static void create() { NativeModule.Record(nameof(IPipeFittingAndAccessoryPressureDropServerBridgeCreator)); }
  }

  public static class IPipePlumbingFixtureFlowServerBridgeCreator
  {
    public static void create() { NativeModule.Record(nameof(IPipePlumbingFixtureFlowServerBridgeCreator)); }
  }
}

namespace Autodesk.Revit.Proxy.DB.Mechanical
{
  /// <summary>Registers the host's duct server bridges; create() records the registration.</summary>
  public static class IDuctFittingAndAccessoryPressureDropServerBridgeCreator
  {
    public static void create() { NativeModule.Record(nameof(IDuctFittingAndAccessoryPressureDropServerBridgeCreator)); }
  }

  public static class IDuctPressureDropServerBridgeCreator
  {
    public static void create() { NativeModule.Record(nameof(IDuctPressureDropServerBridgeCreator)); }
  }
}

namespace Autodesk.Revit.Proxy.DB.IFC
{
  using Autodesk.Revit.Proxy.Common;

  public unsafe class HostObjectSubcomponentInfoProxy : NativeProxy
  {
    public HostObjectSubcomponentInfoProxy(HostObjectSubcomponentInfo* o, bool owned = true) : base(o, owned) { }
  }

  public unsafe class IFCAnyHandleProxy : NativeProxy
  {
    public IFCAnyHandleProxy(IFCAnyHandle* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsIFCAnyHandle() { return (long)m_pNativeObject; }
  }

  public unsafe class IFCConnectedWallDataProxy : NativeProxy
  {
    public IFCConnectedWallDataProxy(IFCConnectedWallData* o, bool owned = true) : base(o, owned) { }
  }

  public unsafe class IFCExtrusionCreationDataProxy : NativeProxy
  {
    public IFCExtrusionCreationDataProxy(IFCExportBodyParams* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsIFCExportBodyParams() { return (long)m_pNativeObject; }
  }

  public unsafe class IFCExtrusionDataProxy : NativeProxy
  {
    public IFCExtrusionDataProxy(IFCExtrusionData* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsIFCExtrusionData() { return (long)m_pNativeObject; }
  }

  public unsafe class IFCFileProxy : NativeProxy
  {
    public IFCFileProxy(IFCFileOwner* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsIFCFileOwner() { return (long)m_pNativeObject; }
  }

  public unsafe class IFCGeometryInfoProxy : NativeProxy
  {
    public IFCGeometryInfoProxy(IFCAPIGeometryInfo* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsIFCAPIGeometryInfo() { return (long)m_pNativeObject; }
  }

  public unsafe class IFCLegacyStairOrRampProxy : NativeProxy
  {
    public IFCLegacyStairOrRampProxy(IFCLegacyStairOrRamp* o, bool owned = true) : base(o, owned) { }
  }

  public unsafe class IFCLevelInfoProxy : NativeProxy
  {
    public IFCLevelInfoProxy(IFCLevelInfo* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsIFCLevelInfo() { return (long)m_pNativeObject; }
  }

  public unsafe class IFCOpeningDataProxy : NativeProxy
  {
    public IFCOpeningDataProxy(IFCOpeningData* o, bool owned = true) : base(o, owned) { }
  }

  public unsafe class IFCProductWrapperProxy : NativeProxy
  {
    public IFCProductWrapperProxy(IFCAPIProductWrapper* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsIFCAPIProductWrapper() { return (long)m_pNativeObject; }
  }

  public unsafe class IFCRangeProxy : NativeProxy
  {
    public IFCRangeProxy(IFCRange* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsIFCRange() { return (long)m_pNativeObject; }
  }

  public unsafe class IFCTransformSetterProxy : NativeProxy
  {
    public IFCTransformSetterProxy(IFCAPITmpTrfSetter* o, bool owned = true) : base(o, owned) { }
    public long getNativeObjectAsIFCAPITmpTrfSetter() { return (long)m_pNativeObject; }
  }

  public unsafe class RoofComponentsProxy : NativeProxy
  {
    public RoofComponentsProxy(RoofComponents* o, bool owned = true) : base(o, owned) { }
  }
}
