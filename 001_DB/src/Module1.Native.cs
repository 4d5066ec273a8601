// Module1's native half: the functions Module1 and the proxies call and no file here holds (delete,
// create/destroy/free, the teardown thunks, the hospice, proxy links) belong to the host's native
// layer; the stand-in for it is NativeModule in stubs/HostNativeLayer.
internal partial class Module1 : NativeModule
{
}
