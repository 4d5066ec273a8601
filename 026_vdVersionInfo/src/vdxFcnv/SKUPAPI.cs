/*
 * Exposes the native slapi library to managed code as P/Invoke declarations plus a few helpers
 * that turn renderer meshes, pen styles and bitmaps into native objects. Every native object is
 * held as an IntPtr handle. Reads follow model to entities to faces, loops and vertices. Writes go
 * through one geometry input: CreateGlobalGeometryFace makes it, CreateFaces adds vertices and
 * triangle faces with a running vertex counter shared across meshes, materials come from
 * CreateMaterial and CreateTexture, and ReleaseGlobalGeometryFace frees it. The nested DllLoad
 * class loads the library from a resolved path when the static DynamicLoad field is initialized,
 * and caches the module handle in a static field.
 */
namespace vdxFcnv
{
	using System;
	using System.ComponentModel;
	using System.Drawing;

	using MiviTro.Serialize;
	using MiviTro.Render;
	using MiviTro.Geometry;
	using MiviTro.Professional.vdObjects;
	using MiviTro.Professional.vdPrimaries;
	using MiviTro.Professional.vdFigures;
	using MiviTro.Professional.vdCollections;
	using MiviTro.Professional.Constants;
	using MiviTro.Generics;
	using MiviTro.Professional.ComponentModel;

	using RenderFormats;
	using MiviTro.Professional.Exceptions;
	using MiviTro.Professional.dSection;
	using MiviTro.Professional.Utilities;
	using PrimitiveRender3d = RenderFormats.PrimitiveRender3d;

	/// <summary>
	/// SketchUp interface.
	/// </summary>
	[System.Security.SuppressUnmanagedCodeSecurity]
	static class SKUPAPI
	{
		#region	Initialize and Terminate
		/// <summary>
		/// Every import below names only this file and no directory. Windows reuses a module that
		/// is already loaded under the same base name, so when DllLoad has loaded the library from
		/// its resolved path, these declarations bind to that copy.
		/// </summary>
		public const string DLLNAME="slapi.dll";

		/// <summary>
		/// Native handles are passed as IntPtr, which follows pointer width in both 32-bit and
		/// 64-bit processes. Throughout this class a zero IntPtr is the null handle, and the
		/// helpers test against IntPtr.Zero.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern bool SUIsInvalid(IntPtr model);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern void SUInitialize();

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern void SUSetInvalid(IntPtr model);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern void SUTerminate();
		#endregion

		#region	Model
		/// <summary>
		/// Most imports return SUResult, and the helpers below treat only SU_ERROR_NONE as success.
		/// Outputs come back through ref parameters, so a caller's variable keeps its starting
		/// value if the native side does not write it.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelGetUnits(IntPtr model, ref SUModelUnits units);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelGetVersion(IntPtr model, ref int major, ref int minor, ref int build);

		/// <summary>
		/// Release and create functions take the handle by ref so the native side can write back
		/// into the caller's variable rather than into a copy.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelRelease(ref IntPtr model);

		/// <summary>
		/// The path is converted to an ANSI BSTR as the MarshalAs attribute says. Characters that
		/// the system ANSI code page cannot represent are not passed through unchanged, and the
		/// same holds for every string parameter declared this way below.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelCreateFromFile(ref IntPtr model, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)]String file_path);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelGetEntities(IntPtr model, ref IntPtr entities);

		/// <summary>
		/// Counts and lengths are IntPtr so they match a native size type on either process width.
		/// The helpers read them with ToInt32, which holds only for counts below int.MaxValue.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelGetNumComponentDefinitions(IntPtr model, ref IntPtr count);

		/// <summary>
		/// Array getters follow one pattern: read the count with the matching GetNum call, allocate
		/// an IntPtr array of that length, pass that length as len, and receive in count how many
		/// handles were written. EnumEntityDictionaries shows this pattern with attribute
		/// dictionaries.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelGetComponentDefinitions(IntPtr model, IntPtr len, IntPtr[] components, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelGetNumLayers(IntPtr model, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelGetLayers(IntPtr model, IntPtr len, IntPtr[] layers, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelGetCamera(IntPtr model, ref IntPtr camera);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelMergeCoplanarFaces(IntPtr model);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelGetNumMaterials(IntPtr model, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelGetMaterials(IntPtr model, IntPtr len, IntPtr[] materials, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelCreate(ref IntPtr model);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelSaveToFile(IntPtr model, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)]String file_path);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelAddMaterials(IntPtr model, IntPtr len, IntPtr[] materials);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelAddLayers(IntPtr model, IntPtr len, IntPtr[] layers);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelAddScenes(IntPtr model, IntPtr len, IntPtr[] scenes);
		#endregion

		#region	Scene
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUSceneGetUseCamera(IntPtr scene, ref bool use_camera);
		#endregion

		#region	Camera
		/// <summary>
		/// Orientation is read into SUPoint3D but set from SUPointskp in SUCameraSetOrientation.
		/// Both are three sequential doubles, so the native side sees the same layout either way.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUCameraGetOrientation(IntPtr camera, ref SUPoint3D position, ref SUPoint3D target, ref SUVector up_vector);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUCameraGetPerspective(IntPtr camera, ref bool perspective);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUCameraGetOrthographicFrustumHeight(IntPtr camera, ref double height);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUCameraGetPerspectiveFrustumFOV(IntPtr camera, ref double LensAngle);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUCameraRelease(ref IntPtr camera);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUCameraSetOrientation(IntPtr camera, ref SUPointskp position, ref SUPointskp target, ref SUVector up_vector);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUCameraSetOrthographicFrustumHeight(IntPtr camera, double height);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUCameraSetPerspective(IntPtr camera, bool perspective);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUCameraSetPerspectiveFrustumFOV(IntPtr camera, double fov);
		#endregion

		#region	Scene
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUSceneCreate(ref IntPtr scene);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelGetNumScenes(IntPtr model, ref IntPtr num_scenes);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelGetScenes(IntPtr model, IntPtr len, IntPtr[] scenes, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUSceneGetCamera(IntPtr scene, ref IntPtr camera);

		/// <summary>
		/// The name comes back as a native string handle, not as characters. GetSUString turns it
		/// into a managed string, and EnumEntityDictionaries creates such a handle with
		/// SUStringCreate before a name call and releases it afterward.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUSceneGetName(IntPtr scene, ref IntPtr name);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUSceneSetName(IntPtr scene, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)]String scene_name);
		#endregion

		#region	Material
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMaterialGetName(IntPtr material, ref IntPtr name);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMaterialGetTexture(IntPtr material, ref IntPtr texture);

		/// <summary>
		/// The four bytes of SUColor are filled in place through the ref, in the red, green, blue,
		/// alpha order of the struct.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMaterialGetColor(IntPtr material, ref SUColor color);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMaterialGetType(IntPtr material, ref SUMaterialType type);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMaterialCreate(ref IntPtr material);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMaterialRelease(ref IntPtr material);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMaterialSetName(IntPtr material, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)]String name);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMaterialSetColor(IntPtr material, ref SUColor color);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMaterialSetTexture(IntPtr material, IntPtr texture);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMaterialGetOpacity(IntPtr material, ref double alpha);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMaterialGetUseOpacity(IntPtr material, ref bool use_opacity);

		/// <summary>
		/// This is the size query paired with SUTextureGetImageData. The byte array passed there
		/// needs at least data_size bytes, and the same data_size value goes in as the length.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUTextureGetImageDataSize(IntPtr texture, ref IntPtr data_size, ref IntPtr bits_per_pixel);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUTextureGetImageData(IntPtr texture, IntPtr data_size, byte[] pixel_data);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUTextureGetDimensions(IntPtr texture, ref IntPtr width, ref IntPtr height, ref double s_scale, ref double t_scale);

		/// <summary>
		/// pixel_data is a raw pointer into unmanaged or pinned memory, not a managed array.
		/// CreateTexture passes a locked bitmap's Scan0, which stays valid only until UnlockBits.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUTextureCreateFromImageData(ref IntPtr texture, IntPtr width, IntPtr height, IntPtr bits_per_pixel, IntPtr pixel_data);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUTextureCreateFromFile(ref IntPtr texture, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)]String file_path, double s_scale, double t_scale);
		#endregion

		#region	Layer
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SULayerCreate(ref IntPtr layer);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SULayerGetName(IntPtr layer, ref IntPtr name);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SULayerGetMaterial(IntPtr layer, ref IntPtr material);

		/// <summary>
		/// The ToEntity, ToDrawingElement and FromEntity conversions return the handle directly
		/// instead of an SUResult, so any failure can only show up in the returned handle itself.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern IntPtr SULayerToEntity(IntPtr layer);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SULayerGetVisibility(IntPtr layer, ref bool visible);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SULayerSetName(IntPtr layer, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)]String name);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SULayerSetVisibility(IntPtr layer, bool visible);
		#endregion

		#region	Component Entities
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesGetNumInstances(IntPtr entities, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesGetNumFaces(IntPtr entities, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesGetFaces(IntPtr entities, IntPtr len, IntPtr[] faces, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesGetInstances(IntPtr entities, IntPtr len, IntPtr[] instances, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesGetCurves(IntPtr entities, IntPtr len, IntPtr[] curves, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesGetNumCurves(IntPtr entities, ref IntPtr count);

		/// <summary>
		/// The standalone_only flag is taken by both the count call and the fetch call. Passing the
		/// same value to both keeps the allocated array length in step with the number of edges
		/// fetched.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesGetNumEdges(IntPtr entities, bool standalone_only, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesGetEdges(IntPtr entities, bool standalone_only, IntPtr len, IntPtr[] edges, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesGetNumGroups(IntPtr entities, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesGetGroups(IntPtr entities, IntPtr len, IntPtr[] groups, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesAddCurves(IntPtr entities, IntPtr len, IntPtr[] curves);

		/// <summary>
		/// This takes a geometry input filled through CreateGlobalGeometryFace and CreateFaces, and
		/// writes its vertices and faces into the entities. weld_vertices is passed through
		/// unchanged.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesFill(IntPtr entities, IntPtr geom_input, bool weld_vertices);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesAddFaces(IntPtr entities, IntPtr len, IntPtr[] faces);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesGetBoundingBox(IntPtr entities, ref SUBoundingBox3D bbox);
		#endregion

		#region	Component Instances
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUComponentInstanceGetDefinition(IntPtr instance, ref IntPtr component);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUComponentDefinitionGetEntities(IntPtr comp_def, ref IntPtr entities);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUComponentDefinitionGetName(IntPtr comp_def, ref IntPtr name);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUComponentInstanceGetName(IntPtr instance, ref IntPtr name);

		/// <summary>
		/// The transform is written into the caller's double array, which must already be allocated
		/// with room for the whole transform. The group and image transform getters below work the
		/// same way.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUComponentInstanceGetTransform(IntPtr instance, double[] transform);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern IntPtr SUComponentInstanceToDrawingElement(IntPtr instance);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUComponentDefinitionCreate(ref IntPtr comp_def);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUComponentDefinitionSetName(IntPtr comp_def, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)]String name);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUComponentDefinitionCreateInstance(IntPtr comp_def, ref IntPtr instance);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUModelAddComponentDefinitions(IntPtr model, IntPtr len, ref IntPtr components);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUComponentInstanceSetTransform(IntPtr instance, double[] transform);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesAddInstance(IntPtr entities, IntPtr instance, IntPtr name);
		#endregion

		#region	Group
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUGroupGetEntities(IntPtr group, ref IntPtr entities);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUGroupGetTransform(IntPtr group, double[] transform);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern IntPtr SUGroupToDrawingElement(IntPtr group);
		#endregion

		#region	String
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUStringGetUTF16Length(IntPtr string_ref, ref IntPtr out_length);
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUStringGetUTF16(IntPtr string_ref, IntPtr char_array_length, char[] out_char_array, ref IntPtr out_number_of_chars_copied);
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUStringCreate(ref IntPtr out_string_ref);
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUStringRelease(ref IntPtr string_ref);
		#endregion

		#region	Loop
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SULoopGetNumVertices(IntPtr loop, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SULoopGetVertices(IntPtr loop, IntPtr len, IntPtr[] vertices, ref IntPtr count);

		/// <summary>
		/// A loop input lists indices into the geometry input's vertex list rather than
		/// coordinates. CreateFace builds one per triangle, adds three indices and then hands it to
		/// SUGeometryInputAddFace.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SULoopInputCreate(ref IntPtr loop_input);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SULoopInputAddVertexIndex(IntPtr loop_input, IntPtr vertex_index);

		/// <summary>
		/// CreateFace calls this with edge indices 0, 1 and 2 on its three-vertex loops. The hidden
		/// flag comes from one bit of the triangle's visibility.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SULoopInputEdgeSetHidden(IntPtr loop_input, IntPtr edge_index, bool hidden);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SULoopGetEdges(IntPtr loop, IntPtr len, IntPtr[] edges, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SULoopGetEdgeUses(IntPtr loop, IntPtr len, IntPtr[] edge_uses, ref IntPtr count);
		#endregion

		#region	Face
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceGetNumEdges(IntPtr face, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceGetEdges(IntPtr face, IntPtr len, IntPtr[] edges, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceGetNumVertices(IntPtr face, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceGetVertices(IntPtr face, IntPtr len, IntPtr[] vertices, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceGetOuterLoop(IntPtr face, ref IntPtr loop);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceGetNumInnerLoops(IntPtr face, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceGetInnerLoops(IntPtr face, IntPtr len, IntPtr[] loops, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceGetFrontMaterial(IntPtr face, ref IntPtr material);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceGetBackMaterial(IntPtr face, ref IntPtr material);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern IntPtr SUFaceToDrawingElement(IntPtr face);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceGetNormal(IntPtr face, ref SUVector normal);

		/// <summary>
		/// The front and back flags choose which sides the helper covers. texture_writer comes from
		/// SUTextureWriterCreate, and the helper is freed with SUUVHelperRelease.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceGetUVHelper(IntPtr face, bool front, bool back, IntPtr texture_writer, ref IntPtr uv_helper);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceSetFrontMaterial(IntPtr face, IntPtr material);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceSetBackMaterial(IntPtr face, IntPtr material);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceCreateSimple(ref IntPtr face, SUPointskp[] vertices3d, IntPtr len);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceCreate(ref IntPtr face, SUPointskp[] vertices3d, ref IntPtr outer_loop);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceGetVertices(IntPtr face, IntPtr len, double[] vertices, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceIsBackMaterialAffine(IntPtr face, ref bool is_affine);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUFaceIsFrontMaterialAffine(IntPtr face, ref bool is_affine);

		/// <summary>
		/// The query point goes by ref as an SUPointskp, and the result is written into SUUVQ.
		/// SUUVHelperGetFrontBackUV wraps this call and its back-side counterpart.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUUVHelperGetFrontUVQ(IntPtr uvhelper, ref SUPointskp point, ref SUUVQ uvq);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUUVHelperGetBackUVQ(IntPtr uvhelper, ref SUPointskp point, ref SUUVQ uvq);
		#endregion

		#region	Image
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesGetNumImages(IntPtr entities, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntitiesGetImages(IntPtr entities, IntPtr len, IntPtr[] images, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUImageGetFileName(IntPtr image, ref IntPtr file_name);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUImageGetDimensions(IntPtr image, ref double width, ref double height);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUImageGetTransform(IntPtr image, double[] transform);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern IntPtr SUImageToDrawingElement(IntPtr image);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUImageGetName(IntPtr image, ref IntPtr name);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern IntPtr SUImageToEntity(IntPtr image);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern IntPtr SUTextureFromEntity(IntPtr entity);
		#endregion

		#region	Curve
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUCurveGetEdges(IntPtr curve, IntPtr len, IntPtr[] edges, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUCurveCreateWithEdges(ref IntPtr curve, IntPtr[] edges, IntPtr len);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUCurveGetNumEdges(IntPtr curve, ref IntPtr count);
		#endregion

		#region	Mesh
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMeshHelperCreateWithTextureWriter(ref IntPtr mesh_ref, IntPtr face_ref, IntPtr texture_writer_ref);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMeshHelperCreate(ref IntPtr mesh_ref, IntPtr face_ref);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMeshHelperGetNumVertices(IntPtr mesh_ref, ref IntPtr count);

		/// <summary>
		/// Vertices come back as a flat double array, so the caller sizes it from
		/// SUMeshHelperGetNumVertices. The shown signature does not fix how many doubles make one
		/// vertex.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMeshHelperGetVertices(IntPtr mesh_ref, IntPtr len, double[] vertices, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMeshHelperGetNumTriangles(IntPtr mesh_ref, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMeshHelperGetVertexIndices(IntPtr mesh_ref, IntPtr len, IntPtr[] indices, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUMeshHelperRelease(ref IntPtr mesh_ref);
		#endregion

		#region	Edge
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEdgeGetStartVertex(IntPtr edge, ref IntPtr vertex);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEdgeGetEndVertex(IntPtr edge, ref IntPtr vertex);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern IntPtr SUEdgeToDrawingElement(IntPtr edge);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEdgeCreate(ref IntPtr edge, ref SUPointskp start, ref SUPointskp end);
		#endregion

		#region	Edge_Use
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEdgeUseGetStartVertex(IntPtr edgeuse, ref IntPtr vertex);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEdgeUseGetNext(IntPtr edgeuse, ref IntPtr next_edgeuse);
		#endregion

		#region	Vertex
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUVertexGetPosition(IntPtr vertex, ref SUPoint3D position);
		#endregion

		#region	Texture (UV Q types)
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUTextureWriterCreate(ref IntPtr writer);

		/// <summary>
		/// The texture id is written into a 64-bit long through the ref, whatever the process
		/// width.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUTextureWriterLoadEntity(IntPtr writer, IntPtr entity, ref long texture_id);
		#endregion

		#region	Drawing Element
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUDrawingElementGetHidden(IntPtr elem, ref bool hide_flag);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUDrawingElementSetHidden(IntPtr elem, bool hide_flag);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUDrawingElementGetLayer(IntPtr elem, ref IntPtr layer);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUDrawingElementSetLayer(IntPtr elem, IntPtr layer);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUDrawingElementGetMaterial(IntPtr elem, ref IntPtr material);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUDrawingElementSetMaterial(IntPtr elem, IntPtr material);
		#endregion

		#region	Geometry
		/// <summary>
		/// A geometry input is built up in order: create, add vertices, add faces that refer to
		/// those vertices by index, set face materials or layers, and finally release with
		/// SUGeometryInputRelease.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUGeometryInputCreate(ref IntPtr geom_input);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUGeometryInputAddVertex(IntPtr geom_input, ref SUPointskp point);

		/// <summary>
		/// outer_loop goes by ref. added_face_index receives the index that the FaceSet calls use
		/// to address this face.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUGeometryInputAddFace(IntPtr geom_input, ref IntPtr outer_loop, ref IntPtr added_face_index);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUGeometryInputFaceSetReverse(IntPtr geom_input, IntPtr face_index, bool reverse);

		/// <summary>
		/// The material input is a by-value layout passed by reference. Its num_uv_coords field
		/// tells how many of the four UV and vertex-index slots are filled.
		/// </summary>
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUGeometryInputFaceSetFrontMaterial(IntPtr geom_input, IntPtr face_index, ref SUMaterialInput material_input);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUGeometryInputFaceSetBackMaterial(IntPtr geom_input, IntPtr face_index, ref SUMaterialInput material_input);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUGeometryInputRelease(ref IntPtr geom_input);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUGeometryInputFaceSetLayer(IntPtr geom_input, IntPtr face_index, IntPtr layer);
		#endregion

		#region	Texture
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUUVHelperRelease(ref IntPtr uvhelper);
		#endregion

		#region	Conversions
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern IntPtr SUFaceToEntity(IntPtr face);
		#endregion

		#region	Attributes
		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntityGetNumAttributeDictionaries(IntPtr entity, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntityGetAttributeDictionaries(IntPtr entity, IntPtr len, IntPtr[] dictionaries, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUEntityGetAttributeDictionary(IntPtr entity, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)]String name, ref IntPtr dictionary);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUAttributeDictionaryGetName(IntPtr dictionary, ref IntPtr name);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUAttributeDictionarySetValue(IntPtr dictionary, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)]String key, IntPtr value_in);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUAttributeDictionaryGetValue(IntPtr dictionary, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)]String key, ref IntPtr value_out);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUAttributeDictionaryGetNumKeys(IntPtr dictionary, ref IntPtr count);

		[System.Runtime.InteropServices.DllImport(DLLNAME, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		public static extern SUResult SUAttributeDictionaryGetKeys(IntPtr dictionary, IntPtr len, IntPtr[] keys, ref IntPtr count);
		#endregion

		#region	Structures
		/// <summary>
		/// A writable point for input calls. Three public doubles in sequential layout match the
		/// native point struct, and the gPoint constructor copies x, y and z.
		/// </summary>
		[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)]
		public struct SUPointskp
		{
			public double x;
			public double y;
			public double z;
			public SUPointskp(gPoint pt)
				: this(pt.x, pt.y, pt.z)
			{
			}
			public SUPointskp(double px, double py, double pz)
			{
				this.x = px; this.y = py; this.z = pz;
			}
			/// <summary>
			/// Each coordinate is formatted with the pattern "0.0000" through
			/// Serializer.DoubleToString, and the three parts are joined with ", ".
			/// </summary>
			public override string ToString()
			{
				return Serializer.DoubleToString(x, "0.0000") + ", " + Serializer.DoubleToString(y, "0.0000") + ", " + Serializer.DoubleToString(z, "0.0000");
			}
		}

		/// <summary>
		/// A read-only point for output calls such as vertex positions, camera orientation and
		/// bounding boxes. The two constants are static, so they take no space and leave the layout
		/// at three doubles.
		/// </summary>
		[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)]
		public struct SUPoint3D
		{
			/// <summary>
			/// 0.0254 is meters per inch, and MeterToInches is its reciprocal, about 39.3701 inches
			/// per meter, so multiplying by one constant undoes the other.
			/// </summary>
			public const double inchesToMeters = 0.0254;
			public const double MeterToInches = 1.0 / (double)0.0254;
			public SUPoint3D(double px, double py, double pz)
			{
				_x = px; _y = py; _z = pz;
			}
			/// <summary>
			/// The order of these private fields fixes the native layout as x, y, z. The properties
			/// have only getters, so values arrive through the constructor or through a native call
			/// writing the struct.
			/// </summary>
			private double _x;
			private double _y;
			private double _z;

			public double x { get { return _x; } }
			public double y { get { return _y; } }
			public double z { get { return _z; } }
		}

		/// <summary>
		/// The layout is two SUPoint3D values in min then max order, six doubles in all, filled by
		/// SUEntitiesGetBoundingBox.
		/// </summary>
		[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)]
		public struct SUBoundingBox3D
		{
			SUPoint3D min_point;
			SUPoint3D max_point;
			public SUPoint3D MinPoint
			{
				get { return min_point; }
				set { min_point = value; }
			}
			public SUPoint3D MaxPoint
			{
				get { return max_point; }
				set { max_point = value; }
			}
		}

		/// <summary>
		/// The vector is used both as an output (face normal, camera up) and as an input (camera
		/// setter). The constructor copies x, y and z from a Vector.
		/// </summary>
		[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)]
		public struct SUVector
		{
			public double x;
			public double y;
			public double z;
			public SUVector(Vector v)
			{
				this.x = v.x; this.y = v.y; this.z = v.z;
			}
		}

		/// <summary>
		/// Holds a UV coordinate together with its Q value, as returned by the UV helper queries.
		/// </summary>
		[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)]
		public struct SUUVQ
		{
			public double U;
			public double V;
			public double Q;
			public override string ToString()
			{
				const string format = "0.0000";
				return Serializer.DoubleToString(U, format) + ", " +Serializer.DoubleToString(V, format) + ", " + Serializer.DoubleToString(Q, format);
			}

			/// <summary>
			/// Keeps U and V as x and y, and sets z to 0 rather than to Q. For example, U 0.5, V
			/// 0.25, Q 2 gives (0.5, 0.25, 0).
			/// </summary>
			public gPoint AsPoint2d()
			{
				return new gPoint(U, V, 0);
			}
		}

		/// <summary>
		/// Four bytes in red, green, blue, alpha order. CreateMaterial fills the first three from
		/// the pen style color and alpha from the pen style's own alpha.
		/// </summary>
		[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)]
		public struct SUColor
		{
			public byte red;
			public byte green;
			public byte blue;
			public byte alpha;
		}

		/// <summary>
		/// Has room for up to four UV pairs with matching vertex indices. A default-constructed
		/// value has num_uv_coords zero and every slot zero, so it carries only the material handle
		/// when that field is set.
		/// </summary>
		[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)]
		public struct SUMaterialInput
		{
			public IntPtr num_uv_coords;
			public double uv_coords_1_x;
			public double uv_coords_1_y;
			public double uv_coords_2_x;
			public double uv_coords_2_y;
			public double uv_coords_3_x;
			public double uv_coords_3_y;
			public double uv_coords_4_x;
			public double uv_coords_4_y;
			public IntPtr vertex_indice_1;
			public IntPtr vertex_indice_2;
			public IntPtr vertex_indice_3;
			public IntPtr vertex_indice_4;
			public IntPtr material;
		}

		/// <summary>
		/// Members take the values 0, 1, 2 in declaration order, and those integers are what
		/// crosses the native boundary. Reordering or inserting members would change how native
		/// values are read.
		/// </summary>
		public enum SUMaterialType
		{
			SUMaterialType_Colored,
			SUMaterialType_Textured,
			SUMaterialType_ColorizedTexture
		}

		/// <summary>
		/// Inches is 0 through Meters at 4, in declaration order. As with the other enums, the
		/// order must line up with the native numbering.
		/// </summary>
		public enum SUModelUnits
		{
			SUModelUnits_Inches,
			SUModelUnits_Feet,
			SUModelUnits_Millimeters,
			SUModelUnits_Centimeters,
			SUModelUnits_Meters
		}

		/// <summary>
		/// SU_ERROR_NONE is 0 because it is declared first. Every helper here treats any other
		/// value as failure, without telling the failure kinds apart.
		/// </summary>
		public enum SUResult
		{
			SU_ERROR_NONE,
			SU_ERROR_NULL_POINTER_INPUT,
			SU_ERROR_INVALID_INPUT,
			SU_ERROR_NULL_POINTER_OUTPUT,
			SU_ERROR_INVALID_OUTPUT,
			SU_ERROR_OVERWRITE_VALID,
			SU_ERROR_GENERIC,
			SU_ERROR_SERIALIZATION,
			SU_ERROR_OUT_OF_RANGE,
			SU_ERROR_NO_DATA,
			SU_ERROR_INSUFFICIENT_SIZE,
			SU_ERROR_UNKNOWN_EXCEPTION
		}
		#endregion
		#region	Helper functions
		/// <summary>
		/// Returns null instead of throwing when the native call fails, so callers must check for
		/// null before using the normal.
		/// </summary>
		public static Vector getFaceNormal(IntPtr face)
		{
			SUVector vec = new SUVector();
			SUResult res = SUFaceGetNormal(face, ref vec);
			if (res != SUResult.SU_ERROR_NONE) { return null; }
			else { return new Vector(vec.x, vec.y, vec.z); }
		}
		/// <summary>
		/// A BackFrontTest of exactly 1 queries the front side, and any other value, such as 0 or
		/// 2, queries the back. On success the result packs U, V and Q into x, y and z, unlike
		/// AsPoint2d, which drops Q; on failure it returns null.
		/// </summary>
		public static gPoint SUUVHelperGetFrontBackUV(int BackFrontTest, IntPtr uvhelper, gPoint orgn)
		{
			SUPointskp temp_vert = new SUPointskp(orgn.x, orgn.y, orgn.z);
			SUUVQ temp_uv_q = new SUUVQ();
			SUResult res = SUResult.SU_ERROR_NONE;
			if (BackFrontTest == 1) { res = SUUVHelperGetFrontUVQ(uvhelper, ref temp_vert, ref temp_uv_q); }
			else { res = SUUVHelperGetBackUVQ(uvhelper, ref temp_vert, ref temp_uv_q); }

			if (res != SUResult.SU_ERROR_NONE) { return null; }
			return new gPoint(temp_uv_q.U, temp_uv_q.V, temp_uv_q.Q);
		}
		/// <summary>
		/// Copies the gPoint into a local SUPointskp because the import needs a ref to a blittable
		/// struct, not to a gPoint.
		/// </summary>
		public static SUResult SUGeometryInputAddVertexRef(IntPtr geom_input, gPoint pt)
		{
			SUPointskp temp_pt = new SUPointskp(pt);
			return SUGeometryInputAddVertex(geom_input, ref temp_pt);
		}
		/// <summary>
		/// Works in two steps: it reads the UTF-16 length, allocates a char array of that length,
		/// then copies into it. The same count variable goes in as capacity and receives the number
		/// of characters copied. For a length of 5, the array holds 5 chars and the string is built
		/// from all 5 slots. Either failure returns an empty string, so a failed read looks the
		/// same as an empty name.
		/// </summary>
		public static string GetSUString(IntPtr SUstring)
		{
			SUResult res = SUResult.SU_ERROR_NONE;
			IntPtr count = IntPtr.Zero;
			res = SUStringGetUTF16Length(SUstring, ref count);
			if (res != SUResult.SU_ERROR_NONE) { return ""; }
			char[] name = new char[count.ToInt32()];
			res = SUStringGetUTF16(SUstring, count, name, ref count);
			if (res != SUResult.SU_ERROR_NONE) { return ""; }
			string sta = new string(name);
			return sta;
		}
		/// <summary>
		/// If the count call fails and leaves count at zero, or the entity has no dictionaries, the
		/// method returns before allocating. The loop bound uses count as rewritten by the fetch
		/// call, which can be smaller than the allocated length.
		/// </summary>
		public static void EnumEntityDictionaries(IntPtr entity)
		{
			IntPtr count = IntPtr.Zero;
			SUEntityGetNumAttributeDictionaries(entity, ref count);
			if (count.ToInt32() == 0) { return; }
			IntPtr[] dictionaries = new IntPtr[count.ToInt32()];
			SUEntityGetAttributeDictionaries(entity, count, dictionaries, ref count);
			for (int i = 0; i < count.ToInt32(); i++)
			{
				// Zero handles in the returned array are skipped so that no name or key query
				// receives a null dictionary.
				if (dictionaries[i] == System.IntPtr.Zero) { continue; }
				IntPtr name = IntPtr.Zero;
				// The string handle must exist before SUAttributeDictionaryGetName writes into it,
				// and it is released only after GetSUString has read it.
				SUStringCreate(ref name);
				SUAttributeDictionaryGetName(dictionaries[i], ref name);
				GetSUString(name);
				SUStringRelease(ref name);

				IntPtr key_count = IntPtr.Zero;
				SUAttributeDictionaryGetNumKeys(dictionaries[i], ref key_count);
			}
		}
		/// <summary>
		/// Skips the native call when the handle is Zero, so passing a handle that was never
		/// created, or whose creation failed, does nothing. The ref lets the release call update
		/// the caller's variable.
		/// </summary>
		public static void ReleaseGlobalGeometryFace(ref IntPtr geom_input)
		{
			if (geom_input != System.IntPtr.Zero)
			{
				SUResult res = SUGeometryInputRelease(ref geom_input);
			}
		}
		/// <summary>
		/// Starts from Zero and returns whatever handle the native call wrote. The handle is the
		/// one CreateFaces fills and ReleaseGlobalGeometryFace frees.
		/// </summary>
		public static IntPtr CreateGlobalGeometryFace()
		{
			IntPtr geom_input = IntPtr.Zero;
			SUGeometryInputCreate(ref geom_input);
			return geom_input;
		}
		/// <summary>
		/// Adds one triangle to the geometry input as a three-vertex loop, hides edges according to
		/// the triangle's visibility bits, and sets the same material on both sides. Only the
		/// triangle's visibility and tp1 through tp3 are read from it.
		/// </summary>
		public static void CreateFace(PrimitiveRender3d.TRIANGLE triangle, int index1, int index2, int index3, IntPtr entities, IntPtr material, IntPtr geom_input, ref int global_vertex_count)
		{
			// A triangle with a repeated index is dropped before any native object is created. For
			// example, indices 2, 5, 2 add nothing.
			if ((index1 == index2) || (index1 == index3) || (index2 == index3)) { return; }
			IntPtr loop_input = IntPtr.Zero;

			SULoopInputCreate(ref loop_input);

			// Indices are local to the current mesh, so the count of vertices already in the
			// geometry input is added. With global_vertex_count 8 and local indices 0, 1, 2, the
			// loop refers to vertices 8, 9 and 10.
			SULoopInputAddVertexIndex(loop_input, new IntPtr(global_vertex_count + index1));
			SULoopInputAddVertexIndex(loop_input, new IntPtr(global_vertex_count + index2));
			SULoopInputAddVertexIndex(loop_input, new IntPtr(global_vertex_count + index3));

			// Bit 0x01 hides loop edge 0, 0x02 hides edge 1 and 0x04 hides edge 2. A visibility of
			// 6 hides edges 1 and 2 and leaves edge 0 visible.
			SULoopInputEdgeSetHidden(loop_input, new IntPtr(0), ((triangle.visibility & 0x01) != 0));
			SULoopInputEdgeSetHidden(loop_input, new IntPtr(1), ((triangle.visibility & 0x02) != 0));
			SULoopInputEdgeSetHidden(loop_input, new IntPtr(2), ((triangle.visibility & 0x04) != 0));

			// Starts at 0 and is overwritten with the new face's index, which both material calls
			// below use to address the face.
			IntPtr added_face_index = new IntPtr(0);
			SUGeometryInputAddFace(geom_input, ref loop_input, ref added_face_index);

			// A default struct leaves num_uv_coords at zero, so a triangle without texture points
			// gets only the material and no UV mapping.
			SUMaterialInput matInput = new SUMaterialInput();
			matInput.material = material;

			// Only tp1 is tested. tp2 and tp3 are read whenever tp1 is present, and the vertex
			// indices repeat the offsets used in the loop so each UV pair lines up with its
			// vertex.
			if (triangle.tp1 != null)
			{
				matInput.num_uv_coords = new IntPtr(3);
				matInput.vertex_indice_1 = new IntPtr(global_vertex_count + index1);
				matInput.vertex_indice_2 = new IntPtr(global_vertex_count + index2);
				matInput.vertex_indice_3 = new IntPtr(global_vertex_count + index3);
				matInput.uv_coords_1_x = triangle.tp1.x;
				matInput.uv_coords_1_y = triangle.tp1.y;
				matInput.uv_coords_2_x = triangle.tp2.x;
				matInput.uv_coords_2_y = triangle.tp2.y;
				matInput.uv_coords_3_x = triangle.tp3.x;
				matInput.uv_coords_3_y = triangle.tp3.y;
			}
			// The same material input, including its UVs, is applied to the front and to the back,
			// so both sides of the face look alike.
			SUGeometryInputFaceSetFrontMaterial(geom_input, added_face_index, ref matInput);
			SUGeometryInputFaceSetBackMaterial(geom_input, added_face_index, ref matInput);
		}
		/// <summary>
		/// Adds every vertex of the mesh first, then walks the face records and splits each quad
		/// into triangles (1,2,3) and (1,3,4). Each triangle goes to CreateFace with indices local
		/// to this mesh, and global_vertex_count advances afterward so the next mesh appends after
		/// these vertices.
		/// </summary>
		public static void CreateMesh(PrimitiveRender3d.MESH mesh, IntPtr entities, IntPtr material, IntPtr geom_input, ref int global_vertex_count)
		{
			foreach (gPoint vert in mesh.VertexList)
			{
				// Vertices go into the geometry input transformed by object2view when one is set.
				// The triangles below are built from untransformed points, but CreateFace uses
				// only indices, visibility and texture points from them.
				gPoint transformed_point = (mesh.object2view != null) ? mesh.object2view.Transform(vert) : vert;
				SUGeometryInputAddVertexRef(geom_input, transformed_point);
			}
				// Each face record spans five entries, of which the first four are read as vertex
				// references. Records start at i = 0, 5, 10 and so on.
				for (int i = 0; i < mesh.FaceList.Count; i += 5)
				{
					int visibility = 0;
					// A negative reference sets one visibility bit per quad edge: 0x01 for the
					// first reference, 0x02 for the second, 0x04 for the third and 0x08 for the
					// fourth. For references 1, -2, 3, 4 the visibility is 2.
					if (mesh.FaceList[i] < 0) { visibility += 1; }
					if (mesh.FaceList[i + 1] < 0) { visibility += 2; }
					if (mesh.FaceList[i + 2] < 0) { visibility += 4; }
					if (mesh.FaceList[i + 3] < 0) { visibility += 8; }

					int normal_index = i / 5;
					// References are 1-based and may carry the visibility sign, so the absolute
					// value minus one gives the 0-based index. For example, -3 becomes 2.
					int vertex_index1 = Math.Abs(mesh.FaceList[i]) - 1;
					int vertex_index2 = Math.Abs(mesh.FaceList[i + 1]) - 1;
					int vertex_index3 = Math.Abs(mesh.FaceList[i + 2]) - 1;
					int vertex_index4 = Math.Abs(mesh.FaceList[i + 3]) - 1;

					gPoint pt1 = mesh.VertexList[vertex_index1];
					gPoint pt2 = mesh.VertexList[vertex_index2];
					gPoint pt3 = mesh.VertexList[vertex_index3];
					gPoint pt4 = mesh.VertexList[vertex_index4];
					// One normal is stored per record, so the record starting at i = 10 uses
					// FaceNormals[2].
					Vector vec = new Vector(mesh.FaceNormals[normal_index]);

					// The first triangle keeps the quad's bits 0x01 and 0x02 for its first two
					// edges and always sets 0x04, so its third edge, the diagonal from vertex 3
					// back to vertex 1, is hidden. With quad visibility 2, the triangle gets 6.
					if ((vertex_index1 != vertex_index2) && (vertex_index1 != vertex_index3) && (vertex_index2 != vertex_index3))
					{
						PrimitiveRender3d.TRIANGLE t1 = new PrimitiveRender3d.TRIANGLE(
							pt1, pt2, pt3, vec, mesh.object2view, mesh.materialMatrix, null, null, null, null, 0, !mesh.penstyle.IsImageRepeated,
								(((visibility & 0x01) | (visibility & 0x02)) | (0x04))); CreateFace(t1, vertex_index1, vertex_index2,
							vertex_index3, entities, material, geom_input, ref global_vertex_count);
					}
					// The second triangle always sets 0x01 to hide the shared diagonal from vertex
					// 1 to vertex 3. Quad bit 0x04 becomes 0x02 and quad bit 0x08 becomes 0x04. A
					// triangle stored as a quad with a repeated last index, such as 0, 1, 2, 2,
					// fails this test and yields only the first triangle.
					if ((vertex_index1 != vertex_index3) && (vertex_index1 != vertex_index4) && (vertex_index3 != vertex_index4))
					{
						PrimitiveRender3d.TRIANGLE t2 = new PrimitiveRender3d.TRIANGLE(
							pt1, pt3, pt4, vec, mesh.object2view, mesh.materialMatrix, null, null, null, null, 0, !mesh.penstyle.IsImageRepeated,
								(0x01 | ((((visibility & 0x04) == 0x04) ? 0x02 : 0x00) + (((visibility & 0x08) == 0x08) ? 0x04 : 0x00)))); CreateFace(t2,
							vertex_index1, vertex_index3, vertex_index4, entities, material, geom_input, ref global_vertex_count);
					}
				}
				// The counter advances only after all faces are added, because CreateFace needs
				// the offset this mesh's vertices started at. A mesh of 4 vertices starting at 8
				// leaves the counter at 12.
				global_vertex_count += mesh.VertexList.Count;
		}
		/// <summary>
		/// Forwards to CreateMesh with the same arguments, so both names give identical results.
		/// </summary>
		public static void CreateFaces(PrimitiveRender3d.MESH mesh, IntPtr entities, IntPtr material, IntPtr geom_input, ref int global_vertex_count)
		{
			CreateMesh(mesh, entities, material, geom_input, ref global_vertex_count);
		}

		/// <summary>
		/// Returns Zero for a null ImageBind, a missing or invalid image, or an image that is not a
		/// Bitmap. Otherwise it returns the handle of a new native texture built from the bitmap's
		/// pixels.
		/// </summary>
		public static IntPtr CreateTexture(MiviTro.Render.ImageBind image)
		{
			if (image == null) return IntPtr.Zero;
			if ((image.Image == null) || (!image.IsValid())) return IntPtr.Zero;
			System.Drawing.Bitmap img = image.Image as System.Drawing.Bitmap;
			if (img == null) return IntPtr.Zero;
			IntPtr textureRef = IntPtr.Zero;
			// Requesting Format32bppArgb makes GDI+ supply 4 bytes per pixel whatever the bitmap's
			// stored format. ReadOnly means no pixel changes are written back.
			System.Drawing.Imaging.BitmapData bData = img.LockBits(new System.Drawing.Rectangle(0, 0, img.Width, img.Height), System.Drawing.Imaging.ImageLockMode.ReadOnly, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
			// Width is taken as Stride divided by 4 bytes per pixel. For example, a stride of 400
			// bytes gives a width of 100. Height comes from the lock data, and bits per pixel is
			// fixed at 32 to match the locked format.
			SUResult res = SUTextureCreateFromImageData(ref textureRef,new IntPtr(bData.Stride/4), new System.IntPtr(bData.Height), new System.IntPtr(32), bData.Scan0);
			// Unlocking comes after the native call because Scan0 points at valid pixel memory
			// only while the bits are locked.
			img.UnlockBits(bData);
			if (res!=SUResult.SU_ERROR_NONE ) return IntPtr.Zero;
			return textureRef;
		}
		/// <summary>
		/// Creates a material named after the pen style, sets its color and, when a texture is
		/// given, the texture. Any failure after creation releases the material and returns Zero,
		/// so callers never receive a half-configured handle.
		/// </summary>
		public static IntPtr CreateMaterial(PrimitiveRender3d.PENSTYLE penstyle, IntPtr texture)
		{
			IntPtr materialRef = IntPtr.Zero;
			SUResult res = SUMaterialCreate(ref materialRef);
			if (res!=SUResult.SU_ERROR_NONE) { return IntPtr.Zero; }
			// The name is "Material_" followed by the pen style Id, so an Id of 7 gives
			// "Material_7". Pen styles with equal Ids produce equal names.
			string name=string.Format("Material_{0}", penstyle.Id.ToString());
			res = SUMaterialSetName(materialRef, name);
			if (res != SUResult.SU_ERROR_NONE) { SUMaterialRelease(ref materialRef); return IntPtr.Zero; }
			SUColor color = new SUColor();
			// Alpha comes from penstyle.alpha, not from the alpha channel of penstyle.color.
			color.red = penstyle.color.R; color.green = penstyle.color.G; color.blue = penstyle.color.B; color.alpha = penstyle.alpha;
			res = SUMaterialSetColor(materialRef, ref color);
			if (res != SUResult.SU_ERROR_NONE) { SUMaterialRelease(ref materialRef); return IntPtr.Zero; }
			// A Zero texture leaves the material colored only, and no texture call is made.
			if (texture != IntPtr.Zero) 
			{
				res = SUMaterialSetTexture(materialRef, texture);
				if (res != SUResult.SU_ERROR_NONE) { SUMaterialRelease(ref materialRef); return IntPtr.Zero; }
			}
			return materialRef;
		}
		#endregion

		#region	Dynamic Load
		/// <summary>
		/// Initializing this static field constructs DllLoad, whose constructor calls GetSkpModule
		/// to load the library once for the process.
		/// </summary>
		internal static DllLoad DynamicLoad = new DllLoad();
		internal class DllLoad
		{
			/// <summary>
			/// Caches the loaded module handle for the process. It stays Zero while loading has not
			/// succeeded, so a later GetSkpModule call tries again.
			/// </summary>
			static IntPtr SkpModule = IntPtr.Zero;
			public DllLoad()
			{
				GetSkpModule();
			}

			/// <summary>
			/// Returns Zero when the file does not exist or when LoadLibrary throws, because the
			/// exception is caught and ignored. Otherwise it returns the value LoadLibrary gives.
			/// </summary>
			static IntPtr LoadModuleLibrary(string filename)
			{
				try
				{
					if (System.IO.File.Exists(filename))
					{
						return MiviTro.WinMessages.Kernel32.LoadLibrary(filename);
					}
				}
				catch { }
				return System.IntPtr.Zero;
			}

			/// <summary>
			/// Resolves the library path, adds a runtime subfolder next to it to the DLL search
			/// path, and loads the library, caching the handle in SkpModule.
			/// </summary>
			public static IntPtr GetSkpModule()
			{
				// Once loading has succeeded, later calls return the cached handle without
				// touching the file system.
				if (SkpModule != IntPtr.Zero) return SkpModule;
				const string LIB_FILENAME_NOPATH = DLLNAME;
				string filename = LIB_FILENAME_NOPATH;
				// In a 64-bit process (IntPtr.Size 8) the library is looked up as
				// "\\x64\\slapi.dll" instead of the bare file name, and Activator.FindFile
				// resolves whichever name is chosen.
				if (IntPtr.Size == 8)
					filename = "\\x64\\" + LIB_FILENAME_NOPATH;
				filename = MiviTro.Serialize.Activator.FindFile(filename);
				// SetDllDirectory must run before LoadLibrary so that the libraries this one
				// depends on are found in the "Microsoft.VC100.CRT" folder beside it when it
				// loads.
				var dir = System.IO.Path.GetDirectoryName(filename)+"\\Microsoft.VC100.CRT";
				MiviTro.WinMessages.Kernel32.SetDllDirectory(dir);

				SkpModule =  LoadModuleLibrary(filename);
				return SkpModule;
			}
		}
		#endregion
	}
}
