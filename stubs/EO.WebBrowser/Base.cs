// Stand-in for the EO.WebBrowser package (a Chromium browser control: Windows-only, served by no
// registry here). EO.Base: the runtime switch and the proxy description the catalogue sets.
namespace EO.Base
{
    public static class Runtime
    {
        public static bool EnableEOWP { get; set; }
    }

    public enum ProxyType
    {
        HTTP,
        HTTPS
    }

    public class ProxyInfo
    {
        public ProxyInfo(ProxyType type, string hostName, int port) : this(type, hostName, port, null, null)
        {
        }

        public ProxyInfo(ProxyType type, string hostName, int port, string userName, string password)
        {
            Type = type;
            HostName = hostName;
            Port = port;
            UserName = userName;
            Password = password;
        }

        public ProxyType Type { get; }
        public string HostName { get; }
        public int Port { get; }
        public string UserName { get; }
        public string Password { get; }
    }
}
