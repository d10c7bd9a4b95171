using System;
using Microsoft.Win32;

namespace NordeDor.Common
{
    /// <summary>
    /// Reads and writes NordeDor values in the registry. Keys are paths below HKEY_LOCAL_MACHINE
    /// unless a root is given. A missing key or value reads as "" or 0; nothing here throws.
    /// </summary>
    public static class HTTPRegistry
    {
        /// <summary>
        /// Makes sure the key exists, creating it when it is missing and may be written.
        /// </summary>
        public static void OpenKey(string strKey)
        {
            try
            {
                using (RegistryKey key = Registry.LocalMachine.CreateSubKey(strKey)) { }
            }
            catch (Exception ex)
            {
                Log.WriteFormatted("HTTPRegistry.OpenKey " + strKey, ex.Message);
            }
        }

        public static string GetRegEntString(string strName, string strKey)
        {
            return GetRegEntString(Registry.LocalMachine, strName, strKey);
        }

        /// <summary>
        /// Reads the default value of a key below root.
        /// </summary>
        public static string GetRegEntString(RegistryKey root, string strKey)
        {
            return GetRegEntString(root, null, strKey);
        }

        public static string GetRegEntString(RegistryKey root, string strName, string strKey)
        {
            object value = GetValue(root, strName, strKey);
            return (value == null) ? string.Empty : value.ToString();
        }

        /// <summary>
        /// Reads a value from the 32-bit view of HKEY_LOCAL_MACHINE, where 32-bit programs
        /// write on a 64-bit machine.
        /// </summary>
        public static string GetRegEntStringWow(string strName, string strKey)
        {
            try
            {
                using (RegistryKey root = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32))
                {
                    return GetRegEntString(root, strName, strKey);
                }
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }

        public static int GetRegEntInt(string strName, string strKey)
        {
            object value = GetValue(Registry.LocalMachine, strName, strKey);
            try
            {
                return (value == null) ? 0 : Convert.ToInt32(value);
            }
            catch (Exception)
            {
                return 0;
            }
        }

        public static bool SetRegEnt(string strName, string strValue, string strKey)
        {
            return SetValue(strName, strValue, RegistryValueKind.String, strKey);
        }

        public static bool SetRegEnt(string strName, int nValue, string strKey)
        {
            return SetValue(strName, nValue, RegistryValueKind.DWord, strKey);
        }

        static object GetValue(RegistryKey root, string strName, string strKey)
        {
            try
            {
                using (RegistryKey key = root.OpenSubKey(strKey))
                {
                    return (key == null) ? null : key.GetValue(strName);
                }
            }
            catch (Exception)
            {
                return null;
            }
        }

        static bool SetValue(string strName, object value, RegistryValueKind kind, string strKey)
        {
            try
            {
                using (RegistryKey key = Registry.LocalMachine.CreateSubKey(strKey))
                {
                    key.SetValue(strName, value, kind);
                }
                return true;
            }
            catch (Exception ex)
            {
                Log.WriteFormatted("HTTPRegistry.SetRegEnt " + strKey + "\\" + strName, ex.Message);
                return false;
            }
        }
    }
}
