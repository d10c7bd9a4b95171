namespace NordeDor.Common
{
    /// <summary>
    /// Text for the log of a ProxySetting value (see NordeDorSettings.PROXY_CONFIG).
    /// </summary>
    public static class ProxySettings
    {
        public static string Display(int nProxySetting)
        {
            switch (nProxySetting)
            {
                case 0: return "0 (no proxy)";
                case NordeDorSettings.PROXY_CONFIG.AUTO: return "1 (automatic)";
                case NordeDorSettings.PROXY_CONFIG.NORDEDOR_PROXY: return "2 (proxy address)";
                default: return nProxySetting.ToString() + " (unknown)";
            }
        }
    }
}
