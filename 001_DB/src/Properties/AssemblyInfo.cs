using System.Runtime.CompilerServices;

// The proxy layer is internal; its tests reach it as the host's own API classes do.
[assembly: InternalsVisibleTo("HostProxyLayer.Tests")]
