using System;

namespace NordeDor.Interop
{
    /// <summary>
    /// OpenProcess access rights, under both the short and the SDK names the callers use.
    /// </summary>
    [Flags]
    public enum ProcessAccessFlags : uint
    {
        VirtualMemoryRead = 0x0010,
        QueryInformation = 0x0400,
        QueryLimitedInformation = 0x1000,
        PROCESS_VM_READ = VirtualMemoryRead,
        PROCESS_QUERY_INFORMATION = QueryInformation
    }

    /// <summary>
    /// dwFilterFlag of EnumProcessModulesEx.
    /// </summary>
    public enum EnumProcessModulesExFlags : uint
    {
        LIST_MODULES_ALL = 0x03
    }

    public enum HRESULT : int
    {
        S_OK = 0
    }

    /// <summary>
    /// Whether a Windows Store app is visible on a monitor.
    /// </summary>
    public enum MONITOR_APP_VISIBILITY
    {
        MAV_UNKNOWN = 0,
        MAV_NO_APP_VISIBLE = 1,
        MAV_APP_VISIBLE = 2
    }

    /// <summary>
    /// PROCESS_DPI_AWARENESS (shcore).
    /// </summary>
    public enum Process_DPI_Awareness
    {
        Process_DPI_Unaware = 0,
        Process_System_DPI_Aware = 1,
        Process_Per_Monitor_DPI_Aware = 2
    }
}
