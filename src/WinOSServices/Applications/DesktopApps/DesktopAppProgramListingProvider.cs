/*
 * Builds a ProgramListing for a process from its main module's version info, and substitutes the
 * executable file name for a blank internal name or title. Any exception there triggers a fallback
 * that retries the module path, then the process name, and keeps only the part after the last
 * backslash.
 */
using NordeDor.Common;
using NordeDor.Interop;
using System;
using System.Windows.Automation;

namespace WinOSServices.Applications.DesktopApps
{
    public class DesktopAppProgramListingProvider
    {

        public ProgramListing GetListing(System.Diagnostics.Process p, IntPtr hwnd)
        {
            ProgramListing listing = new ProgramListing();

            try
            {
                string path = ProcessExtensions.MainModuleFileNameX(p);
                // LastIndexOf returns -1 when there is no backslash, so Substring(slash + 1) then
                // keeps the whole string; for C:\Apps\tool.exe it yields tool.exe.
                int slash = path.LastIndexOf("\\");

                listing.progInternalName = p.MainModule.FileVersionInfo.InternalName;
                listing.progTitle = p.MainModule.FileVersionInfo.FileDescription;

                // A null InternalName or FileDescription makes Trim throw, which lands in the
                // catch block rather than this fallback.
                if (listing.progInternalName.Trim() == String.Empty)
                {
                    listing.progInternalName = path.Substring(slash + 1);
                }

                if (listing.progTitle.Trim() == String.Empty)
                {
                    listing.progTitle = path.Substring(slash + 1);
                }
            }
            catch
            {
                Log.WriteFormatted("ProgramListing", "Error while building ProgramListing for " + "process, trying alternative method...");

                String name = String.Empty;

                try
                {
                    name = ProcessExtensions.MainModuleFileNameX(p);
                }
                catch
                {
                    try
                    {
                        name = p.ProcessName;
                    }
                    catch
                    {
                        Log.WriteFormatted("ProgramListing", "Failed to acquire alternative name on process.");
                    }
                }

                // If every lookup failed, name is still empty and both fields end up as empty
                // strings.
                int lastSlash = name.LastIndexOf("\\");
                listing.progInternalName = name.Substring(lastSlash + 1);
                listing.progTitle = name.Substring(lastSlash + 1);

                Log.WriteFormatted("ProgramListing", "Error handled by trimming process internalname and title " + "to filename: " + listing.progInternalName);
            }

            return listing;
        }
    }
}
