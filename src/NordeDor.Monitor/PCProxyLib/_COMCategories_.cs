/*
 * Two enums whose members get zero-based integer values in declaration order, with none set
 * explicitly, so inserting or reordering a member shifts every later value.
 */
namespace PCProxyLib
{
    #region COM CLSID
    /// <summary>
    /// Members run from 0 for ctCategories to 8 for ctReserved.
    /// </summary>
    public enum _Container {
        ctCategories,
        ctHTTPFilter,
        ctParentalControl,
        ctWatchdog,
        ctFirewall,
        ctSniffer,
        ctCentralServer,
        ctWFP,
        ctReserved,
    }

    /// <summary>
    /// Values run from 0 for dtApplication to 26 for dtClassification.
    /// </summary>
    public enum _Tables : int
    {
        dtApplication, 
        dtPort, 
        dtIP, 
        dtApplicationInv, 
        dtPortInv, 
        dtIPInv, 
        dtSSLApps,
        dtFlags, 
        dtProxy, 
        dtHardExclude, 
        dtHardInclude,
        dtApplicationUDP, 
        dtPortUDP, 
        dtIPUDP, 
        dtApplicationInvUDP, 
        dtPortInvUDP,
        dtIPInvUDP, 
        dtApplicationTCPI, 
        dtPortTCPI, 
        dtIPTCPI, 
        dtApplicationInvTCPI, 
        dtPortInvTCPI,
        dtIPInvTCPI,
        dtProxyApps,
        dtFileDownload,
        dtFieldsExclusion,
        dtClassification
    }

    #endregion
}
