// Stand-in for the host's native functions that Module1 (001_DB, 008_part) calls: the sized delete,
// create/destroy/free of sizes and iterators, the teardown thunks, the discarded-objects hospice,
// proxy links, the core readers and critical sections. Objects made here live on a small native heap
// (HGlobal) and are freed by delete/free*; every call is appended to Calls so a caller can see what
// ran and in which order. Module1 derives from NativeModule, as its native half.
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Threading;
using Autodesk.Revit.Exceptions;
using Autodesk.Revit.Proxy.DB;
using Autodesk.Revit.Proxy.DB.IFC;

public unsafe class NativeModule
{
  /// <summary>Every native call in order, e.g. "destroyRbsSize", "delete 56".</summary>
  public static readonly List<string> Calls = new List<string>();

  /// <summary>Objects the native side has put in the hospice instead of deleting.</summary>
  public static readonly List<IntPtr> Discarded = new List<IntPtr>();

  /// <summary>The host's global hospice; null while the host is not running one.</summary>
  public static void* GlobalHospice;

  public static bool IsAllowedToDeleteOwnedUnmanagedObjects;

  private static readonly HashSet<IntPtr> s_heap = new HashSet<IntPtr>();
  private static readonly Dictionary<IntPtr, object> s_sections = new Dictionary<IntPtr, object>();

  protected NativeModule() { }

  public static void Record([CallerMemberName] string call = null)
  {
    Calls.Add(call);
  }

  /// <summary>Allocates a zeroed native block of the given size.</summary>
  public static void* New(ulong size)
  {
    IntPtr p = Marshal.AllocHGlobal((IntPtr)(long)size);
    for (ulong i = 0; i < size; i++)
      ((byte*)p)[i] = 0;
    s_heap.Add(p);
    return (void*)p;
  }

  private static void Free(void* p)
  {
    if (s_heap.Remove((IntPtr)p))
      Marshal.FreeHGlobal((IntPtr)p);
  }

  public static void delete(void* p, ulong size)
  {
    Record("delete " + size);
    Free(p);
  }

  // Sizes and iterators.
  public static RbsSize* createRbsSize(double nominalDiameter, double innerDiameter, double outerDiameter, bool usedInSizeLists, bool usedInSizing)
  {
    Record();
    return (RbsSize*)New(8);
  }

  public static ConduitSize* createConduitSize(double nominalDiameter, double innerDiameter, double outerDiameter, double bendRadius, bool usedInSizeLists, bool usedInSizing)
  {
    Record();
    return (ConduitSize*)New(8);
  }

  public static void destroyRbsSize(RbsSize* p) { Record(); }
  public static void freeRbsSize(void* p) { Record(); Free(p); }
  public static void destroyConduitSize(ConduitSize* p) { Record(); }
  public static void freeConduitSize(void* p) { Record(); Free(p); }
  public static void destroyConduitSizeSet(ConduitSizeSet* p) { Record(); }
  public static void freeConduitSizeSet(void* p) { Record(); Free(p); }
  public static void destroyConduitSizeIterator(ConduitSizeIterator* p) { Record(); }
  public static void destroyConduitSizeSettingIterator(ConduitSizeSettingIterator* p) { Record(); }
  public static void destroyCableTraySizeIterator(CableTraySizeIterator* p) { Record(); }
  public static void destroyFabricationAncillaryUsage(FabricationAncillaryUsage* p) { Record(); }

  // The hospice keeps objects released on a finalizer thread until the host can delete them.
  public static void* getGlobalHospice() { return GlobalHospice; }
  public static DiscardedObjectsHospice* getDiscardedObjectsHospice(void* globalHospice) { return (DiscardedObjectsHospice*)globalHospice; }
  public static bool getIsAllowedToDeleteOwnedUnmanagedObjects() { return IsAllowedToDeleteOwnedUnmanagedObjects; }

  public static void discardObject(DiscardedObjectsHospice* hospice, void* p)
  {
    Record();
    Discarded.Add((IntPtr)p);
  }

  // Proxy links: the first 8 bytes of a link hold its target.
  public static void* getProxyLinkTarget(ProxyLink* link) { return link == null ? null : *(void**)link; }
  public static void deleteWeakProxyLink(WeakProxyLink* link, uint flags) { Record(); }

  public static void validateManagedInstance(void* p)
  {
    if (p == null)
      throw new InvalidNativeObjectException("The managed object is no longer valid.");
  }

  public static void validateNativeInstance(void* p)
  {
    if (p == null)
      throw new InvalidNativeObjectException("The native object is no longer valid.");
  }

  public static void qvl(ProxyLink* link) { Record(); }

  public static void mqm(LinkHandleOne* target, LinkHandleOne* source)
  {
    Record();
    *(void**)target = *(void**)source;
  }

  public static void mwo(StorageLinkHandle* link) { Record(); }

  public static void mbg(FabricationPartSizeMap* p, ref FabricationPartSizeMapProxy managedObj)
  {
    managedObj = p == null ? null : new FabricationPartSizeMapProxy(p, false);
  }

  // Teardown (destructor) thunks, and the two that free through the host's allocator.
  public static void suo(void* p) { Record(); }
  public static void suj(void* p) { Record(); }
  public static void stj(void* p) { Record(); }
  public static void sqg(void* p) { Record(); }
  public static void spl(void* p) { Record(); }
  public static void rdb(void* p) { Record(); }
  public static void rda(void* p) { Record(); }
  public static void rcy(void* p) { Record(); }
  public static void rcv(void* p) { Record(); }
  public static void rcu(void* p) { Record(); }
  public static void rct(void* p) { Record(); }
  public static void rcs(void* p) { Record(); }
  public static void qze(void* p) { Record(); Free(p); }
  public static void rcm(void* p) { Record(); Free(p); }
  public static void rcz(void* p) { Record(); Free(p); }
  public static void rcx(void* p) { Record(); Free(p); }

  // 008's destroy steps.
  public static void DestroyProductWrapper(IFCAPIProductWrapper* p) { Record(); }
  public static void DestroyTmpTrfSetter(IFCAPITmpTrfSetter* p) { Record(); }
  public static void DestroyRoofComponents(RoofComponents* p) { Record(); }
  public static void DestroyOpeningData(IFCOpeningData* p) { Record(); }
  public static void DestroyLevelInfo(IFCLevelInfo* p) { Record(); }
  public static void DestroyLegacyStairOrRamp(IFCLegacyStairOrRamp* p) { Record(); }
  public static void DestroyIfcGeometryInfo(IFCAPIGeometryInfo* p) { Record(); }
  public static void DestroyHostObjectSubcomponentInfo(HostObjectSubcomponentInfo* p) { Record(); }
  public static void DestroyExtrusionExportResults(IFCFamilyInstanceExtrusionExportResults* p) { Record(); }
  public static void DestroyExportBodyParams(IFCExportBodyParams* p) { Record(); }

  // Core readers: a native object the host keeps is wrapped without ownership.
  public static void ReadFaceFromNativeCore(GFace* p, ref FaceProxy m) { m = p == null ? null : new FaceProxy(p, false); }
  public static void ReadGeometryObjectFromNativeCore(GNode* p, ref GeometryObjectProxy m) { m = p == null ? null : new GeometryObjectProxy(p, false); }
  public static void ReadGeometryElementFromNativeCore(GRep* p, ref GeometryElementProxy m) { m = p == null ? null : new GeometryElementProxy(p, false); }
  public static void ReadIfcAnyHandleCore(IFCAnyHandle* p, ref IFCAnyHandleProxy m) { m = p == null ? null : new IFCAnyHandleProxy(p, false); }
  public static void ReadIfcConnectedWallDataCore(IFCConnectedWallData* p, ref IFCConnectedWallDataProxy m) { m = p == null ? null : new IFCConnectedWallDataProxy(p, false); }
  public static void ReadIfcExtrusionCreationDataCore(IFCExportBodyParams* p, ref IFCExtrusionCreationDataProxy m) { m = p == null ? null : new IFCExtrusionCreationDataProxy(p, false); }
  public static void ReadIfcExtrusionDataCore(IFCExtrusionData* p, ref IFCExtrusionDataProxy m) { m = p == null ? null : new IFCExtrusionDataProxy(p, false); }

  // A critical section is owned by one thread at a time, as the native one is.
  private static object Section(_RTL_CRITICAL_SECTION* cs)
  {
    lock (s_sections)
    {
      if (!s_sections.TryGetValue((IntPtr)cs, out object section))
        s_sections[(IntPtr)cs] = section = new object();
      return section;
    }
  }

  public static void EnterCriticalSection(_RTL_CRITICAL_SECTION* cs) { Monitor.Enter(Section(cs)); }
  public static void LeaveCriticalSection(_RTL_CRITICAL_SECTION* cs) { Monitor.Exit(Section(cs)); }
}
