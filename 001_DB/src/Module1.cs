/*
 * Moves native building-systems objects between managed proxies and native pointers, in both
 * directions. The MarshalXToNative methods write a proxy's native pointer into a caller's slot,
 * and a conversion parameter decides what a null proxy does. The Creator, Take and Wrap methods go
 * the other way and build proxies from native pointers; they differ in whether the slot is emptied
 * and what owned value the constructor gets. Release methods always run a per-type cleanup call
 * first, then free memory only when the caller's flag bits ask for it. The remaining helpers call
 * bridge-creator registration, read or zero raw handle words, or forward link and storage handles
 * to release routines.
 */
using Autodesk.Revit.Proxy;
using Autodesk.Revit.Proxy.Exceptions;
using Autodesk.Revit.Proxy.Common;
using Autodesk.Revit.Proxy.DB;
using Autodesk.Revit.Proxy.DB.Electrical;
using Autodesk.Revit.Proxy.DB.Fabrication;
using Autodesk.Revit.Proxy.DB.Mechanical;
using Autodesk.Revit.Proxy.DB.Plumbing;
using Autodesk.Revit.Proxy.DB.ExtensibleStorage;

internal partial class Module1
{
  /// <summary>
  /// Writes the native pointer behind a distribution system type proxy through nativeObj. A null
  /// proxy has three outcomes, chosen by convParam: with no parameter the method returns without
  /// touching the slot; an option other than AllowNull throws; AllowNull stores a null pointer.
  /// Every MarshalXToNative method below follows this same three-way rule. They differ only in
  /// proxy type, getter and the identifying data in the exception.
  /// </summary>
  internal static unsafe void MarshalDistributionSysTypeToNative(DistributionSysTypeProxy managedObj, RbsDistributionSysType** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      // With no conversion parameter there is no argument name to report and no option to consult,
      // so *nativeObj keeps whatever the caller stored there beforehand.
      if (convParam is null)
        return;
      // Any option other than AllowNull rejects the null proxy. The exception carries
      // convParam.ArgName and the parameter's text, so the failure names the argument, plus a
      // FunctionIdProxy naming the converter routine.
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\inc\\APIRbsDistributionSysTypeProxyTypeConverter.h", 79, "APIRbsDistributionSysTypeProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsRbsDistributionSysType();
  }

  /// <summary>
  /// Creator methods wrap an existing native pointer in a new proxy and return it typed as object,
  /// so every type shares one signature shape. The owned flag crosses the native boundary as a
  /// single byte (UnmanagedType.U1) and is forwarded unchanged to the proxy constructor. The
  /// pointer is not checked, so null is wrapped as given.
  /// </summary>
  internal static unsafe object ElectricalEquipmentProxy_ElectricalEquipment_Creator(ElectricalEquipment* pNativeObj, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool owned)
  {
    return new ElectricalEquipmentProxy(pNativeObj, owned);
  }

  /// <summary>
  /// Same creator shape for load classifications; the pointer and owned flag go straight to the
  /// constructor.
  /// </summary>
  internal static unsafe object ElectricalLoadClassificationProxy_ElectricalLoadClassification_Creator(ElectricalLoadClassification* pNativeObj, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool owned)
  {
    return new ElectricalLoadClassificationProxy(pNativeObj, owned);
  }

  /// <summary>
  /// Same creator shape for electrical settings.
  /// </summary>
  internal static unsafe object ElectricalSettingProxy_ElectricalSetting_Creator(ElectricalSetting* pNativeObj, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool owned)
  {
    return new ElectricalSettingProxy(pNativeObj, owned);
  }

  /// <summary>
  /// Shared release shape: the cleanup routine runs on every call. The memory is freed through
  /// delete, with a fixed second argument of 56, only when bit 0 of flags (value 1) is set. With
  /// flags 0 the object is cleaned up but its storage stays; with flags 1 it is cleaned up and then
  /// freed. The pointer is returned either way.
  /// </summary>
  internal static unsafe void* ReleaseFabricationAncillaryUsage(FabricationAncillaryUsage* h, uint flags)
  {
    suo(h);
    if ((flags & 1u) != 0u)
      delete(h, 56ul);
    return h;
  }

  /// <summary>
  /// Moves the native object out of the slot into a new proxy. The slot is read, then set to null
  /// before the proxy is built, so afterwards only the proxy refers to the object. An empty slot
  /// yields a null proxy and leaves the slot as it was. This constructor takes the pointer alone,
  /// unlike the item-file and folder variants, which pass owned as true.
  /// </summary>
  internal static unsafe void TakeFabricationAncillaryUsageProxy(NativeSlot031* nativeObj, ref FabricationAncillaryUsageProxy managedObj)
  {
    FabricationAncillaryUsage* native = *(FabricationAncillaryUsage**)nativeObj;
    if (native == null)
    {
      managedObj = null;
    }
    else
    {
      *(FabricationAncillaryUsage**)nativeObj = null;
      managedObj = new FabricationAncillaryUsageProxy(native);
    }
  }

  /// <summary>
  /// Same null rules as the other marshal methods, applied to configuration info.
  /// </summary>
  internal static unsafe void MarshalFabricationConfigurationInfoToNative(FabricationConfigurationInfoProxy managedObj, FabricationConfigurationInfo** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      if (convParam is null)
        return;
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\inc\\APIFabricationConfigurationInfoProxyTypeConverter.h", 79, "APIFabricationConfigurationInfoProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsFabricationConfigurationInfo();
  }

  /// <summary>
  /// Creator for configuration info; the owned flag is forwarded unchanged.
  /// </summary>
  internal static unsafe object FabricationConfigurationInfoProxy_FabricationConfigurationInfo_Creator(FabricationConfigurationInfo* pNativeObj, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool owned)
  {
    return new FabricationConfigurationInfoProxy(pNativeObj, owned);
  }

  /// <summary>
  /// Take variant that passes true for owned, since the slot has just been emptied and the proxy is
  /// left as the only holder of the pointer.
  /// </summary>
  internal static unsafe void TakeFabricationItemFileProxy(NativeSlot036* nativeObj, ref FabricationItemFileProxy managedObj)
  {
    FabricationItemFile* native = *(FabricationItemFile**)nativeObj;
    if (native == null)
    {
      managedObj = null;
    }
    else
    {
      *(FabricationItemFile**)nativeObj = null;
      managedObj = new FabricationItemFileProxy(native, true);
    }
  }

  /// <summary>
  /// Wrap methods differ from Take. The pointer is passed in directly, nothing is cleared, and the
  /// proxy gets owned set to false, so whatever already holds nativeObj is left unchanged. A null
  /// pointer gives a null proxy.
  /// </summary>
  internal static unsafe void WrapFabricationItemFileProxy(FabricationItemFile* nativeObj, ref FabricationItemFileProxy managedObj)
  {
    if (nativeObj == null)
      managedObj = null;
    else
      managedObj = new FabricationItemFileProxy(nativeObj, false);
  }

  /// <summary>
  /// Marshals an item-file proxy; the null handling matches the other ToNative methods.
  /// </summary>
  internal static unsafe void MarshalFabricationItemFileToNative(FabricationItemFileProxy managedObj, FabricationItemFile** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      if (convParam is null)
        return;
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\inc\\APIFabricationItemFileProxyTypeConverter.h", 75, "APIFabricationItemFileProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsFabricationItemFile();
  }

  /// <summary>
  /// Same take-and-clear pattern for item folders, with owned passed as true.
  /// </summary>
  internal static unsafe void TakeFabricationItemFolderProxy(NativeSlot037* nativeObj, ref FabricationItemFolderProxy managedObj)
  {
    FabricationItemFolder* native = *(FabricationItemFolder**)nativeObj;
    if (native == null)
    {
      managedObj = null;
    }
    else
    {
      *(FabricationItemFolder**)nativeObj = null;
      managedObj = new FabricationItemFolderProxy(native, true);
    }
  }

  /// <summary>
  /// Wraps an item folder without taking it: owned is false and the caller's pointer is untouched.
  /// </summary>
  internal static unsafe void WrapFabricationItemFolderProxy(FabricationItemFolder* nativeObj, ref FabricationItemFolderProxy managedObj)
  {
    if (nativeObj == null)
      managedObj = null;
    else
      managedObj = new FabricationItemFolderProxy(nativeObj, false);
  }

  /// <summary>
  /// Passes the handle, reinterpreted as ProxyLink*, to qvl. The One, Two and Three variants differ
  /// only in parameter type and make the same call.
  /// </summary>
  internal static unsafe void ReleaseLinkHandleOne(LinkHandleOne* h)
  {
    qvl((ProxyLink*)h);
  }

  internal static unsafe void ReleaseLinkHandleTwo(LinkHandleTwo* h)
  {
    qvl((ProxyLink*)h);
  }

  /// <summary>
  /// Forwards h and other to mqm, both reinterpreted as LinkHandleOne*, so the routine for the
  /// first handle type also serves LinkHandleTwo. It returns h, like an assignment operator, so the
  /// call can be chained.
  /// </summary>
  internal static unsafe LinkHandleTwo* AssignLinkHandle(LinkHandleTwo* h, LinkHandleTwo* other)
  {
    mqm((LinkHandleOne*)h, (LinkHandleOne*)other);
    return h;
  }

  /// <summary>
  /// Third link-handle release, again routed through qvl after the pointer cast.
  /// </summary>
  internal static unsafe void ReleaseLinkHandleThree(LinkHandleThree* h)
  {
    qvl((ProxyLink*)h);
  }

  /// <summary>
  /// Marshals a fabrication part proxy under the shared three-way null rule.
  /// </summary>
  internal static unsafe void MarshalFabricationPartToNative(FabricationPartProxy managedObj, FabricationPart** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      if (convParam is null)
        return;
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\inc\\APIFabricationPartProxyTypeConverter.h", 79, "APIFabricationPartProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsFabricationPart();
  }

  /// <summary>
  /// Moves a service out of its slot into a proxy built with owned true, clearing the slot first.
  /// </summary>
  internal static unsafe void TakeFabricationServiceProxy(NativeSlot046* nativeObj, ref FabricationServiceProxy managedObj)
  {
    FabricationService* native = *(FabricationService**)nativeObj;
    if (native == null)
    {
      managedObj = null;
    }
    else
    {
      *(FabricationService**)nativeObj = null;
      managedObj = new FabricationServiceProxy(native, true);
    }
  }

  /// <summary>
  /// Marshals a service proxy; a null proxy throws unless the option is AllowNull.
  /// </summary>
  internal static unsafe void MarshalFabricationServiceToNative(FabricationServiceProxy managedObj, FabricationService** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      if (convParam is null)
        return;
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\inc\\APIFabricationServiceProxyTypeConverter.h", 75, "APIFabricationServiceProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsFabricationService();
  }

  /// <summary>
  /// Wraps reload swap-out info as non-owned; null in gives null out.
  /// </summary>
  internal static unsafe void WrapReloadSwapOutInfoProxy(ReloadSwapOutInfo* nativeObj, ref ReloadSwapOutInfoProxy managedObj)
  {
    if (nativeObj == null)
      managedObj = null;
    else
      managedObj = new ReloadSwapOutInfoProxy(nativeObj, false);
  }

  /// <summary>
  /// Release with two freeing paths. suj always runs; bit 0 decides whether to free at all, and the
  /// value-4 bit picks the route. Traced: flags 1 runs suj then qze; flags 5 runs suj then delete
  /// with 152; flags 4 runs suj only, because bit 0 is clear and the value-4 bit is never read.
  /// </summary>
  internal static unsafe void* ReleaseFabricationConfigurationInfo(FabricationConfigurationInfo* h, uint flags)
  {
    suj(h);
    if ((flags & 1u) != 0u)
    {
      // The value-4 bit is consulted only inside the bit-0 branch, so it has no effect on its own.
      if ((flags & 4u) == 0u)
        qze(h);
      else
        delete(h, 152ul);
    }
    return h;
  }

  /// <summary>
  /// Single-path release: rcs always runs, and delete with 32 follows only when bit 0 is set.
  /// </summary>
  internal static unsafe void* ReleaseConnectionValidationWarning(ConnectionValidationWarning* h, uint flags)
  {
    rcs(h);
    if ((flags & 1u) != 0u)
      delete(h, 32ul);
    return h;
  }

  /// <summary>
  /// Same single-path shape: rct, then delete with 24 when flags has bit 0.
  /// </summary>
  internal static unsafe void* ReleaseConnectionValidationInfo(ConnectionValidationInfo* h, uint flags)
  {
    rct(h);
    if ((flags & 1u) != 0u)
      delete(h, 24ul);
    return h;
  }

  /// <summary>
  /// rcu always runs; freeing with 32 depends on bit 0 of flags.
  /// </summary>
  internal static unsafe void* ReleaseFabricationVersionInfo(FabricationVersionInfo* h, uint flags)
  {
    rcu(h);
    if ((flags & 1u) != 0u)
      delete(h, 32ul);
    return h;
  }

  /// <summary>
  /// rcv always runs; freeing with 32 depends on bit 0 of flags.
  /// </summary>
  internal static unsafe void* ReleaseReloadSwapOutInfo(ReloadSwapOutInfo* h, uint flags)
  {
    rcv(h);
    if ((flags & 1u) != 0u)
      delete(h, 32ul);
    return h;
  }

  /// <summary>
  /// stj always runs; freeing with 72 depends on bit 0 of flags.
  /// </summary>
  internal static unsafe void* ReleaseConfigurationReloadInfo(ConfigurationReloadInfo* h, uint flags)
  {
    stj(h);
    if ((flags & 1u) != 0u)
      delete(h, 72ul);
    return h;
  }

  /// <summary>
  /// Treats the start of the block as a long and writes zero to its first eight bytes, leaving any
  /// later bytes as they were, then returns the same pointer.
  /// </summary>
  internal static unsafe NativeLayoutBlock123* ResetLongHandle(NativeLayoutBlock123* h)
  {
    *(long*)h = 0L;
    return h;
  }

  /// <summary>
  /// Creator for the configuration object itself; pointer and owned flag pass through unchanged.
  /// </summary>
  internal static unsafe object FabricationConfigurationProxy_FabricationConfiguration_Creator(FabricationConfiguration* pNativeObj, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool owned)
  {
    return new FabricationConfigurationProxy(pNativeObj, owned);
  }

  /// <summary>
  /// Two-path release for dimension data. sqg always runs; flags 1 then frees through rcm, flags 5
  /// through delete with 104, and any value with bit 0 clear frees nothing.
  /// </summary>
  internal static unsafe void* ReleaseFabricationDim(FabricationDim* h, uint flags)
  {
    sqg(h);
    if ((flags & 1u) != 0u)
    {
      if ((flags & 4u) == 0u)
        rcm(h);
      else
        delete(h, 104ul);
    }
    return h;
  }

  /// <summary>
  /// The proxy type name differs from the native type here: a dimension definition proxy converts
  /// to a FabricationDim pointer.
  /// </summary>
  internal static unsafe void MarshalFabricationDimensionDefinitionToNative(FabricationDimensionDefinitionProxy managedObj, FabricationDim** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      if (convParam is null)
        return;
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\inc\\APIFabricationDimProxyTypeConverter.h", 79, "APIFabricationDimProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsFabricationDim();
  }

  /// <summary>
  /// Creator pairing the dimension definition proxy with the FabricationDim pointer it wraps.
  /// </summary>
  internal static unsafe object FabricationDimensionDefinitionProxy_FabricationDim_Creator(FabricationDim* pNativeObj, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool owned)
  {
    return new FabricationDimensionDefinitionProxy(pNativeObj, owned);
  }

  /// <summary>
  /// Marshals a connector proxy; the null handling matches the other converters.
  /// </summary>
  internal static unsafe void MarshalConnectorToNative(ConnectorProxy managedObj, Connector** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      if (convParam is null)
        return;
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\Revit\\RevitDBAPI\\inc\\APIConnectorProxyTypeConverter.h", 79, "APIConnectorProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsConnector();
  }

  /// <summary>
  /// Two-path release for hosted info. rcy always runs; with bit 0 set, rcx frees when the value-4
  /// bit is clear and delete with 88 when it is set.
  /// </summary>
  internal static unsafe void* ReleaseFabricationHostedInfo(FabricationHostedInfo* h, uint flags)
  {
    rcy(h);
    if ((flags & 1u) != 0u)
    {
      if ((flags & 4u) == 0u)
        rcx(h);
      else
        delete(h, 88ul);
    }
    return h;
  }

  /// <summary>
  /// Creator for hosted info; the owned flag is forwarded unchanged.
  /// </summary>
  internal static unsafe object FabricationHostedInfoProxy_FabricationHostedInfo_Creator(FabricationHostedInfo* pNativeObj, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool owned)
  {
    return new FabricationHostedInfoProxy(pNativeObj, owned);
  }

  /// <summary>
  /// Unlike the other Wrap methods, no null check or construction happens here. The pointer and the
  /// managedObj reference go to mbg, so what managedObj ends up holding rests entirely on that
  /// call.
  /// </summary>
  internal static unsafe void WrapFabricationPartSizeMapProxy(FabricationPartSizeMap* nativeObj, ref FabricationPartSizeMapProxy managedObj)
  {
    mbg(nativeObj, ref managedObj);
  }

  /// <summary>
  /// Marshals a part size map proxy under the shared null rule.
  /// </summary>
  internal static unsafe void MarshalFabricationPartSizeMapToNative(FabricationPartSizeMapProxy managedObj, FabricationPartSizeMap** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      if (convParam is null)
        return;
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\Revit\\RevitDBAPI\\inc\\APIFabricationPartSizeMapProxyTypeConverter.h", 83, "APIFabricationPartSizeMapProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsFabricationPartSizeMap();
  }

  /// <summary>
  /// nsp-style single-path release: spl always runs, and delete with 296 follows only when bit 0 is
  /// set.
  /// </summary>
  internal static unsafe void* ReleaseFabricationNetworkChangeService(FabricationNetworkChangeService* h, uint flags)
  {
    spl(h);
    if ((flags & 1u) != 0u)
      delete(h, 296ul);
    return h;
  }

  /// <summary>
  /// Reads the first eight bytes at h as an unsigned 64-bit value. There is no null check, so h
  /// must point to readable memory.
  /// </summary>
  internal static unsafe ulong ReadUInt64Wrapper(UInt64Wrapper* h)
  {
    return *(ulong*)h;
  }

  /// <summary>
  /// Takes a route end from its slot. Like the ancillary-usage variant, its constructor receives
  /// only the pointer.
  /// </summary>
  internal static unsafe void TakeFabricationPartRouteEndProxy(NativeSlot040* nativeObj, ref FabricationPartRouteEndProxy managedObj)
  {
    FabricationPartRouteEnd* native = *(FabricationPartRouteEnd**)nativeObj;
    if (native == null)
    {
      managedObj = null;
    }
    else
    {
      *(FabricationPartRouteEnd**)nativeObj = null;
      managedObj = new FabricationPartRouteEndProxy(native);
    }
  }

  /// <summary>
  /// Marshals a route end proxy; a null proxy follows the option in convParam.
  /// </summary>
  internal static unsafe void MarshalFabricationPartRouteEndToNative(FabricationPartRouteEndProxy managedObj, FabricationPartRouteEnd** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      if (convParam is null)
        return;
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\inc\\APIFabricationPartRouteEndProxyTypeConverter.h", 83, "APIFabricationPartRouteEndProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsFabricationPartRouteEnd();
  }

  /// <summary>
  /// Marshals save-job options; a missing conversion parameter leaves the slot untouched.
  /// </summary>
  internal static unsafe void MarshalFabricationSaveJobOptionsToNative(FabricationSaveJobOptionsProxy managedObj, FabricationSaveJobOptions** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      if (convParam is null)
        return;
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\inc\\APIFabricationSaveJobOptionsProxyTypeConverter.h", 83, "APIFabricationSaveJobOptionsProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsFabricationSaveJobOptions();
  }

  /// <summary>
  /// Takes a service button from its slot, clearing it first and passing true for owned.
  /// </summary>
  internal static unsafe void TakeFabricationServiceButtonProxy(NativeSlot047* nativeObj, ref FabricationServiceButtonProxy managedObj)
  {
    FabricationServiceButton* native = *(FabricationServiceButton**)nativeObj;
    if (native == null)
    {
      managedObj = null;
    }
    else
    {
      *(FabricationServiceButton**)nativeObj = null;
      managedObj = new FabricationServiceButtonProxy(native, true);
    }
  }

  /// <summary>
  /// Marshals a service button proxy with the same three null outcomes.
  /// </summary>
  internal static unsafe void MarshalFabricationServiceButtonToNative(FabricationServiceButtonProxy managedObj, FabricationServiceButton** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      if (convParam is null)
        return;
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\inc\\APIFabricationServiceButtonProxyTypeConverter.h", 75, "APIFabricationServiceButtonProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsFabricationServiceButton();
  }

  /// <summary>
  /// Takes version info from its slot, clearing it first and passing true for owned.
  /// </summary>
  internal static unsafe void TakeFabricationVersionInfoProxy(NativeSlot048* nativeObj, ref FabricationVersionInfoProxy managedObj)
  {
    FabricationVersionInfo* native = *(FabricationVersionInfo**)nativeObj;
    if (native == null)
    {
      managedObj = null;
    }
    else
    {
      *(FabricationVersionInfo**)nativeObj = null;
      managedObj = new FabricationVersionInfoProxy(native, true);
    }
  }

  /// <summary>
  /// Creator for fabrication parts; there is no null check.
  /// </summary>
  internal static unsafe object FabricationPartProxy_FabricationPart_Creator(FabricationPart* pNativeObj, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool owned)
  {
    return new FabricationPartProxy(pNativeObj, owned);
  }

  /// <summary>
  /// Marshals any element proxy to its native Element pointer under the shared null rule.
  /// </summary>
  internal static unsafe void MarshalElementToNative(ElementProxy managedObj, Element** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      if (convParam is null)
        return;
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\Revit\\RevitDBAPI\\inc\\APIElementProxyTypeConverter.h", 79, "APIElementProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsElement();
  }

  /// <summary>
  /// rda always runs; delete with 64 follows only when bit 0 of flags is set.
  /// </summary>
  internal static unsafe void* ReleaseFabricationPartRouteEnd(FabricationPartRouteEnd* h, uint flags)
  {
    rda(h);
    if ((flags & 1u) != 0u)
      delete(h, 64ul);
    return h;
  }

  /// <summary>
  /// Marshals a part type proxy under the shared null rule.
  /// </summary>
  internal static unsafe void MarshalFabricationPartTypeToNative(FabricationPartTypeProxy managedObj, FabricationPartType** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      if (convParam is null)
        return;
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\inc\\APIFabricationPartTypeProxyTypeConverter.h", 79, "APIFabricationPartTypeProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsFabricationPartType();
  }

  /// <summary>
  /// Creator for part types; pointer and flag pass through unchanged.
  /// </summary>
  internal static unsafe object FabricationPartTypeProxy_FabricationPartType_Creator(FabricationPartType* pNativeObj, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool owned)
  {
    return new FabricationPartTypeProxy(pNativeObj, owned);
  }

  /// <summary>
  /// Two-path release for rod info. rdb always runs; with bit 0 set, rcz frees when the value-4 bit
  /// is clear and delete with 56 when it is set.
  /// </summary>
  internal static unsafe void* ReleaseFabricationRodInfo(FabricationRodInfo* h, uint flags)
  {
    rdb(h);
    if ((flags & 1u) != 0u)
    {
      if ((flags & 4u) == 0u)
        rcz(h);
      else
        delete(h, 56ul);
    }
    return h;
  }

  /// <summary>
  /// Creator for rod info.
  /// </summary>
  internal static unsafe object FabricationRodInfoProxy_FabricationRodInfo_Creator(FabricationRodInfo* pNativeObj, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool owned)
  {
    return new FabricationRodInfoProxy(pNativeObj, owned);
  }

  /// <summary>
  /// Another case where the names differ: a schema proxy converts to an ESSchema pointer, with the
  /// usual null rules.
  /// </summary>
  internal static unsafe void MarshalSchemaToNative(SchemaProxy managedObj, ESSchema** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      if (convParam is null)
        return;
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\Foundation\\UtilityAPI\\inc\\APIESSchemaProxyTypeConverter.h", 75, "APIESSchemaProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsESSchema();
  }

  /// <summary>
  /// Passes the handle, reinterpreted as StorageLinkHandle*, to mwo.
  /// </summary>
  internal static unsafe void ReleaseStorageHandle(StorageHandle* h)
  {
    mwo((StorageLinkHandle*)h);
  }

  /// <summary>
  /// Calls the static create on the duct fitting and accessory bridge creator. Nothing is returned
  /// or stored here, so any effect lies inside create.
  /// </summary>
  internal static void InitDuctFittingAndAccessoryBridge()
  {
    IDuctFittingAndAccessoryPressureDropServerBridgeCreator.create();
  }

  /// <summary>
  /// Constructor-style variant: it makes the same create call, then returns h, which is neither
  /// read nor written.
  /// </summary>
  internal static unsafe c.IDuctFittingAndAccessoryPressureDropServerBridgeCreatorConstructor* InitDuctFittingAndAccessoryBridgeCtor(c.IDuctFittingAndAccessoryPressureDropServerBridgeCreatorConstructor* h)
  {
    IDuctFittingAndAccessoryPressureDropServerBridgeCreator.create();
    return h;
  }

  /// <summary>
  /// Calls create on the duct pressure drop bridge creator and keeps no result.
  /// </summary>
  internal static void InitDuctPressureDropBridge()
  {
    IDuctPressureDropServerBridgeCreator.create();
  }

  /// <summary>
  /// Makes the same duct pressure drop create call and hands h back unchanged.
  /// </summary>
  internal static unsafe c.IDuctPressureDropServerBridgeCreatorConstructor* InitDuctPressureDropBridgeCtor(c.IDuctPressureDropServerBridgeCreatorConstructor* h)
  {
    IDuctPressureDropServerBridgeCreator.create();
    return h;
  }

  /// <summary>
  /// Wraps pipe fitting pressure-drop data as non-owned; null in gives null out.
  /// </summary>
  internal static unsafe void WrapPipeFittingAndAccessoryPressureDropDataProxy(PipeFittingAndAccessoryPressureDropData* nativeObj, ref PipeFittingAndAccessoryPressureDropDataProxy managedObj)
  {
    if (nativeObj == null)
      managedObj = null;
    else
      managedObj = new PipeFittingAndAccessoryPressureDropDataProxy(nativeObj, false);
  }

  /// <summary>
  /// Marshals pipe fitting pressure-drop data under the shared three-way null rule.
  /// </summary>
  internal static unsafe void MarshalPipeFittingAndAccessoryPressureDropDataToNative(PipeFittingAndAccessoryPressureDropDataProxy managedObj, PipeFittingAndAccessoryPressureDropData** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      if (convParam is null)
        return;
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\inc\\APIPipeFittingAndAccessoryPressureDropDataProxyTypeConverter.h", 75, "APIPipeFittingAndAccessoryPressureDropDataProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsPipeFittingAndAccessoryPressureDropData();
  }

  /// <summary>
  /// Calls create on the pipe fitting and accessory bridge creator.
  /// </summary>
  internal static void InitPipeFittingAndAccessoryBridge()
  {
    IPipeFittingAndAccessoryPressureDropServerBridgeCreator.create();
  }

  /// <summary>
  /// Makes the same pipe fitting create call and returns the untouched h.
  /// </summary>
  internal static unsafe c.IPipeFittingAndAccessoryPressureDropServerBridgeCreatorConstructor* InitPipeFittingAndAccessoryBridgeCtor(c.IPipeFittingAndAccessoryPressureDropServerBridgeCreatorConstructor* h)
  {
    IPipeFittingAndAccessoryPressureDropServerBridgeCreator.create();
    return h;
  }

  /// <summary>
  /// Wraps plumbing fixture flow data with owned false and leaves the caller's pointer as it is.
  /// </summary>
  internal static unsafe void WrapPipePlumbingFixtureFlowDataProxy(PipePlumbingFixtureFlowData* nativeObj, ref PipePlumbingFixtureFlowDataProxy managedObj)
  {
    if (nativeObj == null)
      managedObj = null;
    else
      managedObj = new PipePlumbingFixtureFlowDataProxy(nativeObj, false);
  }

  /// <summary>
  /// Marshals plumbing fixture flow data; a null proxy throws unless AllowNull is set.
  /// </summary>
  internal static unsafe void MarshalPipePlumbingFixtureFlowDataToNative(PipePlumbingFixtureFlowDataProxy managedObj, PipePlumbingFixtureFlowData** nativeObj, ManagedProxyToNativeParameter convParam)
  {
    if (managedObj is null)
    {
      if (convParam is null)
        return;
      if (convParam.Option != ManagedProxyToNativeOption.AllowNull)
        throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship\\2022_px64\\Source\\BuildingSystems\\BuildingSystemsDBAPI\\inc\\APIPipePlumbingFixtureFlowDataProxyTypeConverter.h", 75, "APIPipePlumbingFixtureFlowDataProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
      *nativeObj = null;
      return;
    }
    *nativeObj = managedObj.getNativeObjectAsPipePlumbingFixtureFlowData();
  }

  /// <summary>
  /// Calls create on the plumbing fixture flow bridge creator.
  /// </summary>
  internal static void InitPipePlumbingFixtureFlowBridge()
  {
    IPipePlumbingFixtureFlowServerBridgeCreator.create();
  }

  /// <summary>
  /// Constructor-style form of the plumbing fixture flow create call; h comes back unchanged.
  /// </summary>
  internal static unsafe c.IPipePlumbingFixtureFlowServerBridgeCreatorConstructor* InitPipePlumbingFixtureFlowBridgeCtor(c.IPipePlumbingFixtureFlowServerBridgeCreatorConstructor* h)
  {
    IPipePlumbingFixtureFlowServerBridgeCreator.create();
    return h;
  }

  /// <summary>
  /// Wraps pipe pressure-drop data without taking it, returning null for a null pointer.
  /// </summary>
  internal static unsafe void WrapPipePressureDropDataProxy(PipePressureDropData* nativeObj, ref PipePressureDropDataProxy managedObj)
  {
    if (nativeObj == null)
      managedObj = null;
    else
      managedObj = new PipePressureDropDataProxy(nativeObj, false);
  }
}
