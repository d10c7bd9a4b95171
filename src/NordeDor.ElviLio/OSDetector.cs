/*
 * Reports operating system traits from Environment, a version check and 64-bit status, through
 * virtual methods that subclasses can override.
 */
using System;

namespace NordeDor.ElviLio
{
    public class OSDetector
    {
        public virtual bool IsModern() 
        {
            // Version 6.3 gives true; 6.1 and 10.0 give false, because Major must equal 6 exactly.
            return Environment.OSVersion.Version.Major == 6 && (Environment.OSVersion.Version.Minor >= 2);
            
        }

        public virtual bool Is64BitOS() 
        {
            return Environment.Is64BitOperatingSystem;
        }

    }
}
