// Stand-in for the host's native structures that 001_DB and 008_part reach through pointers. The
// proxy layer only moves pointers and reads or writes the first 8 bytes of a holder, so each type is
// an opaque, empty declaration; no native layout is copied.

// Elements, sizes and iterators (building systems).
public struct Element { }
public struct Connector { }
public struct AbsCurveType { }
public struct CableTrayType { }
public struct ConduitType { }
public struct CableTrayConduitBase { }
public struct CableTrayConduitRunBase { }
public struct Conduit { }
public struct ConduitRun { }
public struct RbsSize { }
public struct ConduitSize { }
public struct ConduitSizeSet { }
public struct ConduitSizeIterator { }
public struct ConduitSizeSettingIterator { }
public struct CableTraySizeIterator { }
public struct ElectricalEquipment { }
public struct ElectricalLoadClassification { }
public struct ElectricalSetting { }
public struct RbsDistributionSysType { }
public struct ESSchema { }
public struct PipeFittingAndAccessoryPressureDropData { }
public struct PipePlumbingFixtureFlowData { }
public struct PipePressureDropData { }

// Fabrication.
public struct FabricationAncillaryUsage { }
public struct FabricationConfiguration { }
public struct FabricationConfigurationInfo { }
public struct FabricationDim { }
public struct FabricationHostedInfo { }
public struct FabricationItemFile { }
public struct FabricationItemFolder { }
public struct FabricationNetworkChangeService { }
public struct FabricationPart { }
public struct FabricationPartRouteEnd { }
public struct FabricationPartSizeMap { }
public struct FabricationPartType { }
public struct FabricationRodInfo { }
public struct FabricationSaveJobOptions { }
public struct FabricationService { }
public struct FabricationServiceButton { }
public struct FabricationVersionInfo { }
public struct ConfigurationReloadInfo { }
public struct ConnectionValidationInfo { }
public struct ConnectionValidationWarning { }
public struct ReloadSwapOutInfo { }

// Geometry, host objects and the IFC export.
public struct GFace { }
public struct GNode { }
public struct GRep { }
public struct Plane { }
public struct Trf { }
public struct HostObj { }
public struct VWall { }
public struct RoofBase { }
public struct RoofComponents { }
public struct RoomElem { }
public struct SpatialElementBoundaryOptions { }
public struct HostObjectSubcomponentInfo { }
public struct IFCAnyHandle { }
public struct IFCAPIGeometryInfo { }
public struct IFCAPIProductWrapper { }
public struct IFCAPITmpTrfSetter { }
public struct IFCConnectedWallData { }
public struct IFCExportBodyParams { }
public struct IFCExtrusionData { }
public struct IFCFamilyInstanceExtrusionExportResults { }
public struct IFCFileOwner { }
public struct IFCLegacyStairOrRamp { }
public struct IFCLevelInfo { }
public struct IFCOpeningData { }
public struct IFCRange { }

// Holders whose first 8 bytes hold a pointer or a value, and link handles.
public struct NativeSlot031 { }
public struct NativeSlot036 { }
public struct NativeSlot037 { }
public struct NativeSlot040 { }
public struct NativeSlot046 { }
public struct NativeSlot047 { }
public struct NativeSlot048 { }
public struct NativeLayoutBlock123 { }
public struct BarrowKey { }
public struct CopseLink { }
public struct FenHatch { }
public struct FoundryVane { }
public struct KilnDoor { }
public struct SmeltRod { }
public struct TallowCoil { }
public struct TerraceSpar { }
public struct RoofComponentsHandle { }
public struct HandleWrapperA { }
public struct HandleWrapperB { }
public struct HandleWrapperC { }
public struct HandleWrapperD { }
public struct HandleWrapperE { }
public struct HandleWrapperF { }
public struct HandleWrapperG { }
public struct HandleWrapperH { }
public struct Int64Wrapper { }
public struct UInt64Wrapper { }
public struct ProxyLink { }
public struct WeakProxyLink { }
public struct LinkHandleOne { }
public struct LinkHandleTwo { }
public struct LinkHandleThree { }
public struct StorageHandle { }
public struct StorageLinkHandle { }
public struct _RTL_CRITICAL_SECTION { }

public struct DiscardedObjectsHospice
{
  public struct CriticalBlock { }
}

namespace c
{
  public struct IDuctFittingAndAccessoryPressureDropServerBridgeCreatorConstructor { }
  public struct IDuctPressureDropServerBridgeCreatorConstructor { }
  public struct IPipeFittingAndAccessoryPressureDropServerBridgeCreatorConstructor { }
  public struct IPipePlumbingFixtureFlowServerBridgeCreatorConstructor { }
}
