/*
 * Converts between managed proxy objects and native geometry, IFC export, host-object and room
 * objects across an unmanaged boundary, and tears down native objects. Read methods build a proxy
 * from native memory in one of three ways: through a Core routine, by moving a pointer out of a
 * one-slot handle, or by wrapping a raw pointer that stays where it is. Write methods store a
 * proxy's native pointer into a slot supplied by the caller, and a ManagedProxyToNativeParameter
 * decides what a null proxy means. Release methods run a destroy routine and free the memory only
 * when bit 0 of their flag is set. None of the methods keeps state of its own; all of them work
 * through the pointers passed in.
 */
using Autodesk.Revit.Proxy.Exceptions;
using Autodesk.Revit.Proxy.DB.IFC;

internal partial class Module1
{
    /// <summary>
    /// Builds the face proxy through ReadFaceFromNativeCore, then calls SetReadOnlyInternal(true)
    /// on the result. The geometry-object and geometry-element readers below use the same two
    /// steps.
    /// </summary>
    internal unsafe static void ReadFaceFromNative(GFace* nativeObj, ref global::Autodesk.Revit.Proxy.DB.FaceProxy managedObj)
    {
        ReadFaceFromNativeCore(nativeObj, ref managedObj);
        // The Core call can leave managedObj null. The flag is therefore set only on an object
        // that exists, since calling it on null would throw NullReferenceException.
        if (managedObj != null)
        {
            managedObj.SetReadOnlyInternal(true);
        }
    }

    /// <summary>
    /// Stores the proxy's native face pointer into *nativeObj as a 64-bit value, so the slot is
    /// treated as eight bytes. A null proxy is resolved by convParam. With no parameter the slot is
    /// left as it was. With IgnoreNullArg the slot is set to zero. Any other option throws
    /// ArgumentNullExceptionProxy. Every Write method in this class follows this decision tree.
    /// </summary>
    internal unsafe static void WriteFaceToNative(global::Autodesk.Revit.Proxy.DB.FaceProxy managedObj, GFace** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        // This test goes through the proxy type's == operator if one is defined. Several Write
        // methods below cast to object instead, which forces a plain reference comparison.
        if (managedObj == null)
        {
            // With no conversion parameter there is no rule for nulls, so the method returns and
            // the slot keeps whatever the caller stored there before.
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                // A zero pointer is written before returning, so the native side receives an
                // explicit null rather than stale memory.
                return;
            }
            else
            {
                // Any option other than IgnoreNullArg treats a null proxy as an error. The
                // exception carries a FunctionIdProxy that locates the converter, plus
                // convParam.ArgName and the parameter's text.
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\Foundation\\GeomUtilAPI\\inc\\APIGFaceProxyTypeConverter.h", 99, "APIGFaceProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsConstGFace();
    }

    /// <summary>
    /// Builds the geometry-object proxy from a GNode through the Core routine, and flags a non-null
    /// result read-only, as ReadFaceFromNative does.
    /// </summary>
    internal unsafe static void ReadGeometryObjectFromNative(GNode* nativeObj, ref global::Autodesk.Revit.Proxy.DB.GeometryObjectProxy managedObj)
    {
        ReadGeometryObjectFromNativeCore(nativeObj, ref managedObj);
        if (managedObj != null)
        {
            managedObj.SetReadOnlyInternal(true);
        }
    }

    /// <summary>
    /// Writes the proxy's GNode pointer. Null handling matches WriteFaceToNative, including the
    /// uncast == test.
    /// </summary>
    internal unsafe static void WriteGeometryObjectToNative(global::Autodesk.Revit.Proxy.DB.GeometryObjectProxy managedObj, GNode** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if (managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\Foundation\\GeomUtilAPI\\inc\\APIGNodeProxyTypeConverter.h", 99, "APIGNodeProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsConstGNode();
    }

    /// <summary>
    /// Builds the geometry-element proxy from a GRep through the Core routine; a null result is not
    /// flagged.
    /// </summary>
    internal unsafe static void ReadGeometryElementFromNative(GRep* nativeObj, ref global::Autodesk.Revit.Proxy.DB.GeometryElementProxy managedObj)
    {
        ReadGeometryElementFromNativeCore(nativeObj, ref managedObj);
        if (managedObj != null)
        {
            managedObj.SetReadOnlyInternal(true);
        }
    }

    /// <summary>
    /// Writes the proxy's GRep pointer under the same three-way null rule.
    /// </summary>
    internal unsafe static void WriteGeometryElementToNative(global::Autodesk.Revit.Proxy.DB.GeometryElementProxy managedObj, GRep** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if (managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\Foundation\\GeomUtilAPI\\inc\\APIGRepProxyTypeConverter.h", 99, "APIGRepProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsConstGRep();
    }

    /// <summary>
    /// Destroys a native product wrapper and, depending on A_0, frees its 80-byte block. All
    /// Release methods below share this shape and differ only in the destroy routine and the block
    /// size.
    /// </summary>
    internal unsafe static void* ReleaseProductWrapper(IFCAPIProductWrapper* h, uint A_0)
    {
        // Destruction always runs first, whatever A_0 holds, so the object is torn down before its
        // storage is considered.
        DestroyProductWrapper(h);
        // ((A_0 >> 0) & 1) != 0.
        if ((A_0 & 1u) != 0)
        {
            // Only bit 0 of A_0 is tested. For example, A_0 = 1 or 3 gives 1 and frees the block,
            // while A_0 = 0 or 2 gives 0 and leaves the storage to whoever owns it. Higher bits
            // have no effect here.
            delete(h, 80ul);
        }
        // h is returned in both cases. After the free branch it is only an address value and must
        // not be dereferenced.
        return h;
    }

    /// <summary>
    /// Moves a pointer out of a one-slot handle. It reads the handle's first eight bytes, and if
    /// they are nonzero it clears them and wraps the pointer in a new proxy built with true. A zero
    /// slot yields a null proxy and leaves the handle unchanged.
    /// </summary>
    internal unsafe static void ReadHostObjectSubcomponentInfo(TerraceSpar* nativeObj, ref global::Autodesk.Revit.Proxy.DB.IFC.HostObjectSubcomponentInfoProxy managedObj)
    {
        long h = *(long*)(nativeObj + 0);
        // Zero means the handle holds nothing, so no proxy is created and managedObj is
        // overwritten with null even if it held an object before.
        if (h == 0)
        {
            managedObj = null;
        }
        else
        {
            // The slot is zeroed before the proxy is constructed. After this call the handle no
            // longer refers to the object; only the new proxy does.
            HostObjectSubcomponentInfo* o = (HostObjectSubcomponentInfo*)h;
            *(long*)(nativeObj + 0) = 0;
            // This passes true. The raw-pointer overloads of ReadIfcLevelInfo and ReadIfcFileOwner
            // pass false and never modify their source.
            managedObj = new global::Autodesk.Revit.Proxy.DB.IFC.HostObjectSubcomponentInfoProxy(o, true);
        }
    }

    /// <summary>
    /// Writes a host object's native pointer. The object cast means only a true null reference
    /// takes the convParam path, whatever == overload the proxy type has.
    /// </summary>
    internal unsafe static void WriteHostObject(global::Autodesk.Revit.Proxy.DB.HostObjectProxy managedObj, HostObj** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if ((object)managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\HostObj\\HostObjDBAPI\\inc\\APIHostObjProxyTypeConverter.h", 79, "APIHostObjProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsHostObj();
    }

    /// <summary>
    /// Delegates entirely to ReadIfcAnyHandleCore. Unlike the face and geometry readers, it does
    /// not flag the result read-only.
    /// </summary>
    internal unsafe static void ReadIfcAnyHandle(IFCAnyHandle* nativeObj, ref global::Autodesk.Revit.Proxy.DB.IFC.IFCAnyHandleProxy managedObj)
    {
        ReadIfcAnyHandleCore(nativeObj, ref managedObj);
    }

    /// <summary>
    /// Writes the handle proxy's native pointer, with the same skip, zero or throw outcome for a
    /// null proxy.
    /// </summary>
    internal unsafe static void WriteIfcAnyHandle(global::Autodesk.Revit.Proxy.DB.IFC.IFCAnyHandleProxy managedObj, IFCAnyHandle** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if (managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\Interface\\IntfIFCAPI\\inc\\APIIFCAnyHandleProxyTypeConverter.h", 83, "APIIFCAnyHandleProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsIFCAnyHandle();
    }

    /// <summary>
    /// Uses the same move-out-of-handle steps as ReadHostObjectSubcomponentInfo, so a successful
    /// read leaves the handle's slot at zero.
    /// </summary>
    internal unsafe static void ReadIfcGeometryInfo(BarrowKey* nativeObj, ref global::Autodesk.Revit.Proxy.DB.IFC.IFCGeometryInfoProxy managedObj)
    {
        long h = *(long*)(nativeObj + 0);
        if (h == 0)
        {
            managedObj = null;
        }
        else
        {
            IFCAPIGeometryInfo* o = (IFCAPIGeometryInfo*)h;
            *(long*)(nativeObj + 0) = 0;
            // The proxy is built with the one-argument constructor here, not the flagged form most
            // handle readers use.
            managedObj = new global::Autodesk.Revit.Proxy.DB.IFC.IFCGeometryInfoProxy(o);
        }
    }

    /// <summary>
    /// Writes the geometry-info proxy's native pointer under the standard null rule.
    /// </summary>
    internal unsafe static void WriteIfcGeometryInfo(global::Autodesk.Revit.Proxy.DB.IFC.IFCGeometryInfoProxy managedObj, IFCAPIGeometryInfo** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if (managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\Interface\\IntfIFCAPI\\inc\\APIIFCAPIGeometryInfoProxyTypeConverter.h", 83, "APIIFCAPIGeometryInfoProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsIFCAPIGeometryInfo();
    }

    /// <summary>
    /// Moves a product-wrapper pointer out of its handle and clears the slot. A zero slot gives a
    /// null proxy.
    /// </summary>
    internal unsafe static void ReadIfcProductWrapper(CopseLink* nativeObj, ref global::Autodesk.Revit.Proxy.DB.IFC.IFCProductWrapperProxy managedObj)
    {
        long h = *(long*)(nativeObj + 0);
        if (h == 0)
        {
            managedObj = null;
        }
        else
        {
            IFCAPIProductWrapper* o = (IFCAPIProductWrapper*)h;
            *(long*)(nativeObj + 0) = 0;
            // The proxy is built with true, like the other handle readers that take ownership of
            // the slot's pointer.
            managedObj = new global::Autodesk.Revit.Proxy.DB.IFC.IFCProductWrapperProxy(o, true);
        }
    }

    /// <summary>
    /// Writes the product-wrapper proxy's native pointer. A null proxy is skipped, written as zero
    /// or rejected according to convParam.
    /// </summary>
    internal unsafe static void WriteIfcProductWrapper(global::Autodesk.Revit.Proxy.DB.IFC.IFCProductWrapperProxy managedObj, IFCAPIProductWrapper** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if (managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\Interface\\IntfIFCAPI\\inc\\APIIFCAPIProductWrapperProxyTypeConverter.h", 75, "APIIFCAPIProductWrapperProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsIFCAPIProductWrapper();
    }

    /// <summary>
    /// Moves a transform-setter pointer out of its handle. After a nonzero read the handle's first
    /// eight bytes are zero.
    /// </summary>
    internal unsafe static void ReadIfcTransformSetter(FenHatch* nativeObj, ref global::Autodesk.Revit.Proxy.DB.IFC.IFCTransformSetterProxy managedObj)
    {
        long h = *(long*)(nativeObj + 0);
        if (h == 0)
        {
            managedObj = null;
        }
        else
        {
            IFCAPITmpTrfSetter* o = (IFCAPITmpTrfSetter*)h;
            *(long*)(nativeObj + 0) = 0;
            managedObj = new global::Autodesk.Revit.Proxy.DB.IFC.IFCTransformSetterProxy(o, true);
        }
    }

    /// <summary>
    /// Writes the transform-setter proxy's native pointer under the standard null rule.
    /// </summary>
    internal unsafe static void WriteIfcTransformSetter(global::Autodesk.Revit.Proxy.DB.IFC.IFCTransformSetterProxy managedObj, IFCAPITmpTrfSetter** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if (managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\Interface\\IntfIFCAPI\\inc\\APIIFCAPITmpTrfSetterProxyTypeConverter.h", 75, "APIIFCAPITmpTrfSetterProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsIFCAPITmpTrfSetter();
    }

    /// <summary>
    /// Delegates entirely to ReadIfcConnectedWallDataCore. No read-only flag is applied.
    /// </summary>
    internal unsafe static void ReadIfcConnectedWallData(IFCConnectedWallData* nativeObj, ref global::Autodesk.Revit.Proxy.DB.IFC.IFCConnectedWallDataProxy managedObj)
    {
        ReadIfcConnectedWallDataCore(nativeObj, ref managedObj);
    }

    /// <summary>
    /// Delegates to the Core routine that reads an IFCExportBodyParams into an extrusion-creation
    /// proxy; no flag is applied.
    /// </summary>
    internal unsafe static void ReadIfcExtrusionCreationData(IFCExportBodyParams* nativeObj, ref global::Autodesk.Revit.Proxy.DB.IFC.IFCExtrusionCreationDataProxy managedObj)
    {
        ReadIfcExtrusionCreationDataCore(nativeObj, ref managedObj);
    }

    /// <summary>
    /// The proxy's type name differs from the native one, but the pointer written comes from
    /// getNativeObjectAsIFCExportBodyParams.
    /// </summary>
    internal unsafe static void WriteIfcExtrusionCreationData(global::Autodesk.Revit.Proxy.DB.IFC.IFCExtrusionCreationDataProxy managedObj, IFCExportBodyParams** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if (managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\Interface\\IntfIFCAPI\\inc\\APIIFCExportBodyParamsProxyTypeConverter.h", 83, "APIIFCExportBodyParamsProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsIFCExportBodyParams();
    }

    /// <summary>
    /// Delegates entirely to ReadIfcExtrusionDataCore.
    /// </summary>
    internal unsafe static void ReadIfcExtrusionData(IFCExtrusionData* nativeObj, ref global::Autodesk.Revit.Proxy.DB.IFC.IFCExtrusionDataProxy managedObj)
    {
        ReadIfcExtrusionDataCore(nativeObj, ref managedObj);
    }

    /// <summary>
    /// Writes the extrusion-data proxy's native pointer with the usual null handling.
    /// </summary>
    internal unsafe static void WriteIfcExtrusionData(global::Autodesk.Revit.Proxy.DB.IFC.IFCExtrusionDataProxy managedObj, IFCExtrusionData** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if (managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\Interface\\IntfIFCAPI\\inc\\APIIFCExtrusionDataProxyTypeConverter.h", 83, "APIIFCExtrusionDataProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsIFCExtrusionData();
    }

    /// <summary>
    /// Moves a stair-or-ramp pointer out of its handle and clears the slot; a zero slot gives a
    /// null proxy.
    /// </summary>
    internal unsafe static void ReadIfcLegacyStairOrRamp(KilnDoor* nativeObj, ref global::Autodesk.Revit.Proxy.DB.IFC.IFCLegacyStairOrRampProxy managedObj)
    {
        long h = *(long*)(nativeObj + 0);
        if (h == 0)
        {
            managedObj = null;
        }
        else
        {
            IFCLegacyStairOrRamp* o = (IFCLegacyStairOrRamp*)h;
            *(long*)(nativeObj + 0) = 0;
            // Like ReadIfcGeometryInfo, this uses the one-argument constructor.
            managedObj = new global::Autodesk.Revit.Proxy.DB.IFC.IFCLegacyStairOrRampProxy(o);
        }
    }

    /// <summary>
    /// This overload takes a handle. It clears the handle's slot and builds the proxy with true.
    /// The overload below takes the object pointer itself.
    /// </summary>
    internal unsafe static void ReadIfcLevelInfo(SmeltRod* nativeObj, ref global::Autodesk.Revit.Proxy.DB.IFC.IFCLevelInfoProxy managedObj)
    {
        long h = *(long*)(nativeObj + 0);
        if (h == 0)
        {
            managedObj = null;
        }
        else
        {
            IFCLevelInfo* o = (IFCLevelInfo*)h;
            *(long*)(nativeObj + 0) = 0;
            managedObj = new global::Autodesk.Revit.Proxy.DB.IFC.IFCLevelInfoProxy(o, true);
        }
    }

    /// <summary>
    /// Wraps a raw level-info pointer without touching any memory, so the caller's pointer remains
    /// valid and in use after the call.
    /// </summary>
    internal unsafe static void ReadIfcLevelInfo(IFCLevelInfo* nativeObj, ref global::Autodesk.Revit.Proxy.DB.IFC.IFCLevelInfoProxy managedObj)
    {
        // A null pointer maps to a null proxy; nothing is constructed.
        if (nativeObj == null)
        {
            managedObj = null;
        }
        else
        {
            // This passes false, in contrast with the handle overload, which clears its slot and
            // passes true.
            managedObj = new global::Autodesk.Revit.Proxy.DB.IFC.IFCLevelInfoProxy(nativeObj, false);
        }
    }

    /// <summary>
    /// Writes the level-info proxy's native pointer under the standard null rule.
    /// </summary>
    internal unsafe static void WriteIfcLevelInfo(global::Autodesk.Revit.Proxy.DB.IFC.IFCLevelInfoProxy managedObj, IFCLevelInfo** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if (managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\Interface\\IntfIFCAPI\\inc\\APIIFCLevelInfoProxyTypeConverter.h", 75, "APIIFCLevelInfoProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsIFCLevelInfo();
    }

    /// <summary>
    /// Moves an opening-data pointer out of its handle, zeroing the slot. A zero slot gives a null
    /// proxy.
    /// </summary>
    internal unsafe static void ReadIfcOpeningData(FoundryVane* nativeObj, ref global::Autodesk.Revit.Proxy.DB.IFC.IFCOpeningDataProxy managedObj)
    {
        long h = *(long*)(nativeObj + 0);
        if (h == 0)
        {
            managedObj = null;
        }
        else
        {
            IFCOpeningData* o = (IFCOpeningData*)h;
            *(long*)(nativeObj + 0) = 0;
            managedObj = new global::Autodesk.Revit.Proxy.DB.IFC.IFCOpeningDataProxy(o, true);
        }
    }

    /// <summary>
    /// Writes the range proxy's native pointer. No matching reader appears here.
    /// </summary>
    internal unsafe static void WriteIfcRange(global::Autodesk.Revit.Proxy.DB.IFC.IFCRangeProxy managedObj, IFCRange** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if (managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\Interface\\IntfIFCAPI\\inc\\APIIFCRangeProxyTypeConverter.h", 83, "APIIFCRangeProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsIFCRange();
    }

    /// <summary>
    /// Writes a plane's native pointer. The object cast makes the null test a pure reference check.
    /// </summary>
    internal unsafe static void WritePlane(global::Autodesk.Revit.Proxy.DB.PlaneProxy managedObj, Plane** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if ((object)managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\Foundation\\GeomUtilAPI\\inc\\APIPlaneProxyTypeConverter.h", 73, "APIPlaneProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsPlane();
    }

    /// <summary>
    /// Writes a roof's native pointer. Null handling follows the cast-to-object form.
    /// </summary>
    internal unsafe static void WriteRoofBase(global::Autodesk.Revit.Proxy.DB.RoofBaseProxy managedObj, RoofBase** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if ((object)managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\HostObj\\HostObjDBAPI\\inc\\APIRoofBaseProxyTypeConverter.h", 79, "APIRoofBaseProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsRoofBase();
    }

    /// <summary>
    /// Moves a roof-components pointer out of its handle and builds the proxy with true; the
    /// handle's slot ends at zero.
    /// </summary>
    internal unsafe static void ReadRoofComponents(RoofComponentsHandle* nativeObj, ref global::Autodesk.Revit.Proxy.DB.IFC.RoofComponentsProxy managedObj)
    {
        long h = *(long*)(nativeObj + 0);
        if (h == 0)
        {
            managedObj = null;
        }
        else
        {
            RoofComponents* o = (RoofComponents*)h;
            *(long*)(nativeObj + 0) = 0;
            managedObj = new global::Autodesk.Revit.Proxy.DB.IFC.RoofComponentsProxy(o, true);
        }
    }

    /// <summary>
    /// Takes a SpatialElementProxy but stores the pointer returned by getNativeObjectAsRoomElem.
    /// </summary>
    internal unsafe static void WriteRoomElem(global::Autodesk.Revit.Proxy.DB.SpatialElementProxy managedObj, RoomElem** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if ((object)managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\RoomAreaPlan\\RoomAreaPlanDBAPI\\inc\\APIRoomElemProxyTypeConverter.h", 79, "APIRoomElemProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsRoomElem();
    }

    /// <summary>
    /// Writes the boundary-options proxy's native pointer under the standard null rule.
    /// </summary>
    internal unsafe static void WriteSpatialElementBoundaryOptions(global::Autodesk.Revit.Proxy.DB.SpatialElementBoundaryOptionsProxy managedObj, SpatialElementBoundaryOptions** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if ((object)managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\RoomAreaPlan\\RoomAreaPlanDBAPI\\inc\\APISpatialElementBoundaryOptionsProxyTypeConverter.h", 70, "APISpatialElementBoundaryOptionsProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsSpatialElementBoundaryOptions();
    }

    /// <summary>
    /// Writes a transform's native pointer into a Trf slot, with reference-only null testing.
    /// </summary>
    internal unsafe static void WriteTransform(global::Autodesk.Revit.Proxy.DB.TransformProxy managedObj, Trf** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if ((object)managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\Foundation\\UtilityAPI\\inc\\APITrfProxyTypeConverter.h", 70, "APITrfProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsTrf();
    }

    /// <summary>
    /// Writes a wall proxy's native pointer as a VWall pointer.
    /// </summary>
    internal unsafe static void WriteWall(global::Autodesk.Revit.Proxy.DB.WallProxy managedObj, VWall** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if ((object)managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\HostObj\\HostObjDBAPI\\inc\\APIVWallProxyTypeConverter.h", 79, "APIVWallProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsVWall();
    }

    /// <summary>
    /// Records cs in the block's first pointer-sized field, then acquires it. LeaveCriticalBlock
    /// reads that field back, so the block must not be overwritten between the two calls.
    /// </summary>
    internal unsafe static DiscardedObjectsHospice.CriticalBlock* EnterCriticalBlock(DiscardedObjectsHospice.CriticalBlock* h, _RTL_CRITICAL_SECTION* cs)
    {
        *(_RTL_CRITICAL_SECTION**)h = cs;
        // EnterCriticalSection blocks until this thread owns cs. The same thread may enter again,
        // and each entry needs its own matching leave.
        EnterCriticalSection(cs);
        // The block is returned so the caller can hold it until LeaveCriticalBlock.
        return h;
    }

    /// <summary>
    /// Releases the section stored by EnterCriticalBlock. Calling it on a block that was never
    /// entered passes whatever the field holds to LeaveCriticalSection.
    /// </summary>
    internal unsafe static void LeaveCriticalBlock(DiscardedObjectsHospice.CriticalBlock* h)
    {
        LeaveCriticalSection(*(_RTL_CRITICAL_SECTION**)h);
    }

    /// <summary>
    /// The body is empty, so the pointer is neither read nor freed.
    /// </summary>
    internal unsafe static void ReleaseEmptyPointer(void* A_0)
    {
    }

    /// <summary>
    /// Returns the wrapper's first eight bytes reinterpreted as a long.
    /// </summary>
    internal unsafe static long ReadInt64Wrapper(Int64Wrapper* h)
    {
        return *(long*)h;
    }

    /// <summary>
    /// Destroys a transform setter and frees its 32-byte block only when bit 0 of A_0 is set.
    /// </summary>
    internal unsafe static void* ReleaseTmpTrfSetter(IFCAPITmpTrfSetter* h, uint A_0)
    {
        DestroyTmpTrfSetter(h);
        // ((A_0 >> 0) & 1) != 0.
        if ((A_0 & 1u) != 0)
        {
            // For example, A_0 = 1 frees the block, while A_0 = 0 runs only the destroy step.
            delete(h, 32ul);
        }
        return h;
    }

    /// <summary>
    /// Sets the wrapper's first eight bytes to zero and returns the same pointer, so the call can
    /// be used as an expression. The overloads below do the same for other wrapper types.
    /// </summary>
    internal unsafe static HandleWrapperA* ClearNativeHandle(HandleWrapperA* h)
    {
        *(long*)h = 0;
        return h;
    }

    /// <summary>
    /// Destroys an extrusion-export result and, when bit 0 of A_0 is set, frees its 48-byte block.
    /// </summary>
    internal unsafe static void* ReleaseExtrusionExportResults(IFCFamilyInstanceExtrusionExportResults* h, uint A_0)
    {
        DestroyExtrusionExportResults(h);
        // ((A_0 >> 0) & 1) != 0.
        if ((A_0 & 1u) != 0)
        {
            // With A_0 = 0 the object's memory stays allocated after destruction, and h still
            // points to it.
            delete(h, 48ul);
        }
        return h;
    }

    /// <summary>
    /// Destroys a stair-or-ramp object; it frees 80 bytes only when A_0's low bit is set.
    /// </summary>
    internal unsafe static void* ReleaseLegacyStairOrRamp(IFCLegacyStairOrRamp* h, uint A_0)
    {
        DestroyLegacyStairOrRamp(h);
        // ((A_0 >> 0) & 1) != 0.
        if ((A_0 & 1u) != 0)
        {
            delete(h, 80ul);
        }
        return h;
    }

    /// <summary>
    /// Destroys subcomponent info. Its block is the largest freed here, at 176 bytes, and only when
    /// bit 0 of A_0 is set.
    /// </summary>
    internal unsafe static void* ReleaseHostObjectSubcomponentInfo(HostObjectSubcomponentInfo* h, uint A_0)
    {
        DestroyHostObjectSubcomponentInfo(h);
        // ((A_0 >> 0) & 1) != 0.
        if ((A_0 & 1u) != 0)
        {
            delete(h, 176ul);
        }
        return h;
    }

    /// <summary>
    /// Destroys roof components, then frees 64 bytes if A_0 is odd.
    /// </summary>
    internal unsafe static void* ReleaseRoofComponents(RoofComponents* h, uint A_0)
    {
        DestroyRoofComponents(h);
        // ((A_0 >> 0) & 1) != 0.
        if ((A_0 & 1u) != 0)
        {
            delete(h, 64ul);
        }
        return h;
    }

    /// <summary>
    /// Destroys opening data, then frees 40 bytes if A_0 is odd.
    /// </summary>
    internal unsafe static void* ReleaseOpeningData(IFCOpeningData* h, uint A_0)
    {
        DestroyOpeningData(h);
        // ((A_0 >> 0) & 1) != 0.
        if ((A_0 & 1u) != 0)
        {
            delete(h, 40ul);
        }
        return h;
    }

    /// <summary>
    /// Zeroes the first eight bytes of this wrapper type and returns it.
    /// </summary>
    internal unsafe static HandleWrapperB* ClearNativeHandle(HandleWrapperB* h)
    {
        *(long*)h = 0;
        return h;
    }

    internal unsafe static HandleWrapperC* ClearNativeHandle(HandleWrapperC* h)
    {
        *(long*)h = 0;
        return h;
    }

    internal unsafe static HandleWrapperD* ClearNativeHandle(HandleWrapperD* h)
    {
        *(long*)h = 0;
        return h;
    }

    internal unsafe static HandleWrapperE* ClearNativeHandle(HandleWrapperE* h)
    {
        *(long*)h = 0;
        return h;
    }

    internal unsafe static HandleWrapperF* ClearNativeHandle(HandleWrapperF* h)
    {
        *(long*)h = 0;
        return h;
    }

    internal unsafe static HandleWrapperG* ClearNativeHandle(HandleWrapperG* h)
    {
        *(long*)h = 0;
        return h;
    }

    /// <summary>
    /// Destroys geometry info, then frees its 96-byte block if A_0 is odd.
    /// </summary>
    internal unsafe static void* ReleaseIfcGeometryInfo(IFCAPIGeometryInfo* h, uint A_0)
    {
        DestroyIfcGeometryInfo(h);
        // ((A_0 >> 0) & 1) != 0.
        if ((A_0 & 1u) != 0)
        {
            delete(h, 96ul);
        }
        return h;
    }

    /// <summary>
    /// Writes the color as a 32-bit value rather than a pointer. Its null handling differs from the
    /// other Write methods.
    /// </summary>
    internal unsafe static void WriteColor(global::Autodesk.Revit.Proxy.DB.ColorProxy managedObj, uint* nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if ((object)managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                // Under IgnoreNullArg nothing is written, so the target keeps its previous color
                // value instead of being set to zero.
                return;
            }
            else
            {
                // Other options reject a null color with ArgumentNullExceptionProxy, as in the
                // pointer writers.
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\Foundation\\UtilityAPI\\Source\\APIAColorProxyTypeConverter.h", 40, "APIAColorProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(int*)nativeObj = (int)managedObj.getAColor();
    }

    /// <summary>
    /// Moves a file-owner pointer out of its handle and builds the proxy with true; the handle's
    /// slot is zeroed.
    /// </summary>
    internal unsafe static void ReadIfcFileOwner(TallowCoil* nativeObj, ref global::Autodesk.Revit.Proxy.DB.IFC.IFCFileProxy managedObj)
    {
        long h = *(long*)(nativeObj + 0);
        if (h == 0)
        {
            managedObj = null;
        }
        else
        {
            IFCFileOwner* o = (IFCFileOwner*)h;
            *(long*)(nativeObj + 0) = 0;
            managedObj = new global::Autodesk.Revit.Proxy.DB.IFC.IFCFileProxy(o, true);
        }
    }

    /// <summary>
    /// Wraps a raw file-owner pointer with false and leaves the pointer untouched; null gives null.
    /// </summary>
    internal unsafe static void ReadIfcFileOwner(IFCFileOwner* nativeObj, ref global::Autodesk.Revit.Proxy.DB.IFC.IFCFileProxy managedObj)
    {
        if (nativeObj == null)
        {
            managedObj = null;
        }
        else
        {
            managedObj = new global::Autodesk.Revit.Proxy.DB.IFC.IFCFileProxy(nativeObj, false);
        }
    }

    /// <summary>
    /// Writes the file proxy's IFCFileOwner pointer under the standard null rule.
    /// </summary>
    internal unsafe static void WriteIfcFileOwner(global::Autodesk.Revit.Proxy.DB.IFC.IFCFileProxy managedObj, IFCFileOwner** nativeObj, ManagedProxyToNativeParameter convParam)
    {
        if (managedObj == null)
        {
            if ((object)convParam == null)
            {
                return;
            }
            else if (convParam.Option == ManagedProxyToNativeOption.ManagedToNativeOption_IgnoreNullArg)
            {
                *(long*)(nativeObj) = 0;
                return;
            }
            else
            {
                throw new ArgumentNullExceptionProxy(new FunctionIdProxy("E:\\Ship23.0.1\\2023_px64\\Source\\Interface\\IntfIFCAPI\\inc\\APIIFCFileOwnerProxyTypeConverter.h", 75, "APIIFCFileOwnerProxyTypeConverter::ManagedToNative"), convParam.ArgName, convParam.ToString());
            }
        }
        *(long*)(nativeObj) = managedObj.getNativeObjectAsIFCFileOwner();
    }

    /// <summary>
    /// Destroys export body params, then frees its 160-byte block if A_0 is odd.
    /// </summary>
    internal unsafe static void* ReleaseExportBodyParams(IFCExportBodyParams* h, uint A_0)
    {
        DestroyExportBodyParams(h);
        // ((A_0 >> 0) & 1) != 0.
        if ((A_0 & 1u) != 0)
        {
            delete(h, 160ul);
        }
        return h;
    }

    /// <summary>
    /// Destroys level info, then frees 88 bytes if A_0 is odd.
    /// </summary>
    internal unsafe static void* ReleaseLevelInfo(IFCLevelInfo* h, uint A_0)
    {
        DestroyLevelInfo(h);
        // ((A_0 >> 0) & 1) != 0.
        if ((A_0 & 1u) != 0)
        {
            delete(h, 88ul);
        }
        return h;
    }

    /// <summary>
    /// Zeroes the first eight bytes of this wrapper type and returns it, like the other
    /// ClearNativeHandle overloads.
    /// </summary>
    internal unsafe static HandleWrapperH* ClearNativeHandle(HandleWrapperH* h)
    {
        *(long*)h = 0;
        return h;
    }
}
