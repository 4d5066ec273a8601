/*
 * Tests for the proxy layer that converts between managed proxy objects and native pointers, run
 * against a NativeModule that records each native call by name in Calls and each pointer sent to
 * the hospice in Discarded. The constructor clears both lists and resets the global hospice and
 * the deletion permission, because these are static and xUnit builds a new instance for every
 * test. The tests cover writing proxies or null into native slots, taking and borrowing native
 * objects, release functions driven by flag bits, single release on Dispose, release on the
 * finalizer path, and the critical block. Addresses of stack locals are passed as native objects,
 * and pointers are compared as long values.
 */
using System;
using System.Threading;
using Autodesk.Revit.Proxy.DB;
using Autodesk.Revit.Proxy.DB.Electrical;
using Autodesk.Revit.Proxy.DB.IFC;
using Autodesk.Revit.Proxy.Exceptions;
using Xunit;

// The stand-in's call record is shared, so the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace HostProxyLayer.Tests
{
  public unsafe class ProxyLayerTests
  {
    /// <summary>
    /// A nonzero pattern written into the slot before each conversion, so that a kept target can be
    /// told apart from one overwritten with null, which reads as 0.
    /// </summary>
    private const long Sentinel = 0x5A5A5A5AL;

    public ProxyLayerTests()
    {
      NativeModule.Calls.Clear();
      NativeModule.Discarded.Clear();
      NativeModule.GlobalHospice = null;
      // The defaults every test starts from are no hospice and no deletion of owned objects;
      // ReleaseWithoutDisposing changes both.
      NativeModule.IsAllowedToDeleteOwnedUnmanagedObjects = false;
    }

    /// <summary>
    /// A null option yields a null parameter, so the converter gets no option object at all; the
    /// "keep" rows with null check that case for each converter.
    /// </summary>
    private static ManagedProxyToNativeParameter Param(ManagedProxyToNativeOption? option)
    {
      return option.HasValue ? new ManagedProxyToNativeParameter("arg", option.Value) : null;
    }

    // 001 reads AllowNull, 008 IgnoreNullArg: both write null; WriteColor keeps its target instead.
    [Theory]
    [InlineData("element", null, "keep")]
    [InlineData("element", ManagedProxyToNativeOption.AllowNull, "zero")]
    [InlineData("element", ManagedProxyToNativeOption.ManagedToNativeOption_ThrowOnNullArg, "throw")]
    [InlineData("geometry", null, "keep")]
    [InlineData("geometry", ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg, "zero")]
    [InlineData("geometry", ManagedProxyToNativeOption.ManagedToNativeOption_ThrowOnNullArg, "throw")]
    [InlineData("color", null, "keep")]
    [InlineData("color", ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg, "keep")]
    [InlineData("color", ManagedProxyToNativeOption.ManagedToNativeOption_ThrowOnNullArg, "throw")]
    public void NullProxyToNative(string converter, ManagedProxyToNativeOption? option, string expected)
    {
      // Eight bytes from NativeModule.New is room enough for the pointer the element and geometry
      // converters write and for the uint WriteColor writes.
      long* slot = (long*)NativeModule.New(8);
      *slot = Sentinel;
      Action write = () =>
      {
        if (converter == "element")
          Module1.MarshalElementToNative(null, (Element**)slot, Param(option));
        else if (converter == "geometry")
          Module1.WriteGeometryObjectToNative(null, (GNode**)slot, Param(option));
        else
          Module1.WriteColor(null, (uint*)slot, Param(option));
      };
      // In the throw rows the final assertion still expects Sentinel, so the exception comes
      // before anything is written. The exception's ParamName is the name given to the parameter.
      if (expected == "throw")
        Assert.Equal("arg", Assert.Throws<ArgumentNullExceptionProxy>(write).ParamName);
      else
        write();
      // Trace: for ("geometry", IgnoreNullArg), the slot holding Sentinel reads 0 afterwards. For
      // ("color", IgnoreNullArg) it still reads Sentinel.
      Assert.Equal(expected == "zero" ? 0L : Sentinel, *slot);
    }

    [Fact]
    public void ProxyToNativeWritesTheNativeObject()
    {
      long element = 0, node = 0, slot1 = 0, slot2 = 0;
      uint color = 0;
      var param = Param(ManagedProxyToNativeOption.ManagedToNativeOption_ThrowOnNullArg);
      Module1.MarshalElementToNative(new ElementProxy((Element*)&element, false), (Element**)&slot1, param);
      Module1.WriteGeometryObjectToNative(new GeometryObjectProxy((GNode*)&node, false), (GNode**)&slot2, param);
      // The colour value reaches the uint target unchanged.
      Module1.WriteColor(new ColorProxy(0x00FF8040u), &color, param);
      Assert.Equal((long)&element, slot1);
      Assert.Equal((long)&node, slot2);
      Assert.Equal(0x00FF8040u, color);
    }

    [Fact]
    public void TakeMovesOwnershipOutOfTheSlot()
    {
      long service = 0, level = 0;
      long slot001 = (long)&service, slot008 = (long)&level, empty = 0;
      FabricationServiceProxy taken = null;
      IFCLevelInfoProxy read = null;
      // Taking from a slot moves the pointer out: both slots read 0 afterwards, and each resulting
      // proxy is owned and holds the original address.
      Module1.TakeFabricationServiceProxy((NativeSlot046*)&slot001, ref taken);
      Module1.ReadIfcLevelInfo((SmeltRod*)&slot008, ref read);
      Assert.Equal(0L, slot001);
      Assert.Equal(0L, slot008);
      Assert.True(taken.IsOwned && read.IsOwned);
      Assert.Equal((long)&service, (long)taken.getNativeObjectAsFabricationService());
      Assert.Equal((long)&level, read.getNativeObjectAsIFCLevelInfo());

      taken = new FabricationServiceProxy((FabricationService*)&service);
      // Taking from an empty slot sets the reference to null, replacing the proxy it held before.
      Module1.TakeFabricationServiceProxy((NativeSlot046*)&empty, ref taken);
      Assert.Null(taken);
    }

    [Fact]
    public void WrapAndReadBorrowWithoutTouchingTheSource()
    {
      long level = 0, file = 0, setting = 0;
      IFCLevelInfoProxy read = null;
      FabricationItemFileProxy wrapped = null;
      // Reading and wrapping only borrow: neither proxy is owned, and the object behind the
      // pointer is not written.
      Module1.ReadIfcLevelInfo((IFCLevelInfo*)&level, ref read);
      Module1.WrapFabricationItemFileProxy((FabricationItemFile*)&file, ref wrapped);
      Assert.False(read.IsOwned || wrapped.IsOwned);
      Assert.Equal(0L, level);

      // The creator's true argument yields an owned proxy over the same address.
      var created = (ElectricalSettingProxy)Module1.ElectricalSettingProxy_ElectricalSetting_Creator((ElectricalSetting*)&setting, true);
      Assert.True(created.IsOwned);
      Assert.Equal((long)&setting, (long)created.getNativeObjectAsElement());

      FaceProxy face = new FaceProxy(null);
      // A null face pointer sets the reference to null even though it held a proxy; a non-null
      // pointer gives a read-only proxy.
      Module1.ReadFaceFromNative(null, ref face);
      Assert.Null(face);
      Module1.ReadFaceFromNative((GFace*)&level, ref face);
      Assert.True(face.IsReadOnly);
    }

    // Bit 0 frees after the teardown; bit 2 picks the sized delete over the allocator's free.
    [Theory]
    [InlineData("configurationInfo", 0u, "suj")]
    [InlineData("configurationInfo", 1u, "suj,qze")]
    [InlineData("configurationInfo", 5u, "suj,delete 152")]
    [InlineData("ancillaryUsage", 1u, "suo,delete 56")]
    [InlineData("productWrapper", 0u, "DestroyProductWrapper")]
    [InlineData("productWrapper", 3u, "DestroyProductWrapper,delete 80")]
    public void ReleaseFollowsTheFlags(string kind, uint flags, string expected)
    {
      // Whatever the type, every release function is expected to return the same handle it was
      // given.
      void* h = NativeModule.New(8);
      void* returned;
      if (kind == "configurationInfo")
        returned = Module1.ReleaseFabricationConfigurationInfo((FabricationConfigurationInfo*)h, flags);
      else if (kind == "ancillaryUsage")
        returned = Module1.ReleaseFabricationAncillaryUsage((FabricationAncillaryUsage*)h, flags);
      else
        returned = Module1.ReleaseProductWrapper((IFCAPIProductWrapper*)h, flags);
      Assert.Equal((long)h, (long)returned);
      // Trace for the existing bit comment: configurationInfo with 5 (bits 0 and 2) logs "suj" and
      // then "delete 152"; with 1 it logs "suj,qze"; with 0 only "suj". productWrapper with 3 logs
      // DestroyProductWrapper and then "delete 80".
      Assert.Equal(expected, string.Join(",", NativeModule.Calls));
    }

    [Fact]
    public void DisposeReleasesTheNativeObjectOnce()
    {
      var size = new MEPSizeProxy(2.0, 1.8, 2.2, true, false);
      Assert.True(size.getNativeObjectAsRbsSize() != null);
      // The second Dispose adds no calls. In the expected string each create, destroy, free and
      // delete appears exactly once, and the delete sizes 32 and 56 match the sizes the objects
      // were allocated with.
      size.Dispose();
      size.Dispose();
      Assert.True(size.getNativeObjectAsRbsSize() == null);

      var iterator = new ConduitSizeIteratorProxy((ConduitSizeIterator*)NativeModule.New(32));
      iterator.Dispose();
      iterator.Dispose();

      long usage = (long)NativeModule.New(56);
      FabricationAncillaryUsageProxy taken = null;
      Module1.TakeFabricationAncillaryUsageProxy((NativeSlot031*)&usage, ref taken);
      taken.Dispose();
      taken.Dispose();

      Assert.Equal("createRbsSize,destroyRbsSize,freeRbsSize,destroyConduitSizeIterator,delete 32,destroyFabricationAncillaryUsage,delete 56",
        string.Join(",", NativeModule.Calls));
      // A null native pointer passed to the iterator proxy constructor throws
      // ArgumentNullExceptionProxy naming "object".
      Assert.Equal("object", Assert.Throws<ArgumentNullExceptionProxy>(() => new CableTraySizeIteratorProxy(null)).ParamName);
    }

    // Released without disposing (finalizer path): to the hospice when there is one, else deleted
    // only when the host allows it; the proxy lets go of the pointer either way.
    [Theory]
    [InlineData(true, false, "discardObject")]
    [InlineData(false, true, "destroyConduitSize,freeConduitSize")]
    [InlineData(false, false, "")]
    public void ReleaseWithoutDisposing(bool hospice, bool allowed, string expected)
    {
      // Only the address of this local is used, to make GlobalHospice non-null.
      long globalHospice = 0;
      var size = new ConduitSizeProxy(1.0, 0.9, 1.1, 0.5, true, true);
      // Calls is cleared after construction, so the expected strings contain only what the release
      // itself does.
      NativeModule.Calls.Clear();
      NativeModule.GlobalHospice = hospice ? &globalHospice : null;
      NativeModule.IsAllowedToDeleteOwnedUnmanagedObjects = allowed;
      void* native = size.getNativeObjectAsConduitSize();

      size.ReleaseUnmanagedResources(false);
      // Dispose after the finalizer-path release adds no calls. The proxy has already let go of
      // the pointer, so nothing is released twice.
      size.Dispose();

      Assert.Equal(expected, string.Join(",", NativeModule.Calls));
      // Trace: with a hospice the only call is discardObject and Discarded holds the native
      // pointer. With no hospice but deletion allowed, the calls are destroy and then free. With
      // neither, there are no calls and Discarded stays empty.
      Assert.Equal(hospice ? new[] { (IntPtr)native } : new IntPtr[0], NativeModule.Discarded);
    }

    [Fact]
    public void CriticalBlockLeavesTheSectionItEntered()
    {
      long cs = 0, block = 0;
      var section = (_RTL_CRITICAL_SECTION*)&cs;
      // Entering stores the section pointer in the block, which is how LeaveCriticalBlock knows
      // what to leave.
      Module1.EnterCriticalBlock((DiscardedObjectsHospice.CriticalBlock*)&block, section);
      Assert.Equal((long)section, block);

      IntPtr shared = (IntPtr)section;
      // The other thread enters the same section. cs and block live on this thread's stack, and
      // this frame stays alive until the final Join returns.
      var other = new Thread(() =>
      {
        long otherBlock = 0;
        Module1.EnterCriticalBlock((DiscardedObjectsHospice.CriticalBlock*)&otherBlock, (_RTL_CRITICAL_SECTION*)shared);
        Module1.LeaveCriticalBlock((DiscardedObjectsHospice.CriticalBlock*)&otherBlock);
      });
      other.Start();
      // A Join that times out after 200 ms shows the other thread is still waiting on the held
      // section. It completes only after this thread leaves, within the 5 s allowed.
      Assert.False(other.Join(200));
      Module1.LeaveCriticalBlock((DiscardedObjectsHospice.CriticalBlock*)&block);
      Assert.True(other.Join(5000));
    }
  }
}
