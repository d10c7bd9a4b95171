using System;
using System.Collections.Generic;
using System.Net.NetworkInformation;
using System.Text;

namespace NordeDor.Common
{
    /// <summary>
    /// The machine's network hardware addresses, which identify a workstation to the server.
    /// </summary>
    public static class MacAddr
    {
        /// <summary>
        /// The addresses of every network adapter except loopback and tunnel ones, each in the form
        /// 00-11-22-AA-BB-CC, comma separated; empty when there is none.
        /// </summary>
        public static string GetMacAddrs()
        {
            List<string> macs = new List<string>();
            foreach (NetworkInterface adapter in NetworkInterface.GetAllNetworkInterfaces())
            {
                if (adapter.NetworkInterfaceType == NetworkInterfaceType.Loopback || adapter.NetworkInterfaceType == NetworkInterfaceType.Tunnel)
                    continue;
                string mac = adapter.GetPhysicalAddress().ToString();
                if (mac.Length == 0 || mac.Trim('0').Length == 0)
                    continue;
                MakeAMacAddr(ref mac);
                if (!macs.Contains(mac))
                    macs.Add(mac);
            }
            return string.Join(",", macs.ToArray());
        }

        /// <summary>
        /// Turns the bare hex digits PhysicalAddress.ToString gives ("001122AABBCC") into
        /// "00-11-22-AA-BB-CC".
        /// </summary>
        public static void MakeAMacAddr(ref string macAddress)
        {
            string hex = (macAddress ?? string.Empty).Replace("-", "").Replace(":", "").ToUpperInvariant();
            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < hex.Length; i += 2)
            {
                if (sb.Length > 0)
                    sb.Append('-');
                sb.Append(hex.Substring(i, Math.Min(2, hex.Length - i)));
            }
            macAddress = sb.ToString();
        }
    }
}
