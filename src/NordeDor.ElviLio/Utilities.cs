/*
 * Gathers machine diagnostics into one text report, and holds screen capture, bitmap resize and
 * registry reading helpers. GenerateEnvironmentReport drives the report. It writes host, network,
 * settings, OS, culture, runtime and Office lines, then queries WMI for memory, system, video,
 * processor, service and process data. Through GetServiceState and GetWinsockCatalog it also runs
 * sc.exe and netsh.exe. The install-state text and the Winsock catalog text pass through the
 * private AppendInstallState overload by reference, so that call must come before the legacy check
 * and the catalog section. Most failures are logged, swallowed or written into the report rather
 * than thrown.
 */
namespace NordeDor.ElviLio
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.IO;
    using System.Management;
    using System.Net;
    using System.Net.NetworkInformation;
    using System.Net.Sockets;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Text;
    using Microsoft.Win32;

    using NordeDor.Common;

    using Inst = NordeDor.Common.NordeDorSettings;
    using Shut = System.Windows.Forms.Application;
    using System.ServiceProcess;
    using System.Diagnostics;
    using NordeDor.Interop;

    public class Utilities
    {
        /// <summary>
        /// This wonderful method will generate an Environment report.  Perfect for debugging!
        /// </summary>
        /// <returns></returns>
        public static String GenerateEnvironmentReport()
        {
            // Two builders are kept apart: EnvironmentReport holds the machine details and
            // InstallState holds the service and filtering checks. InstallState is filled partway
            // through, but it is written first in the final text.
            StringBuilder EnvironmentReport = new StringBuilder();
            StringBuilder InstallState = new StringBuilder();
            // AppendInstallState fills this by reference with the netsh Winsock catalog text. If
            // the WMI block fails before that call, it stays empty and the catalog section at the
            // end prints a blank.
            string catalogResult = string.Empty;
            string Key = @"SOFTWARE\Microsoft\Internet Explorer";

            HTTPRegistry.OpenKey(Key);
            NordeDor.Common.NordeDorSettings DK = NordeDorSettings.Load();

            EnvironmentReport.Append("Host Name: \t\t\t");
            EnvironmentReport.AppendLine(Dns.GetHostName().ToString());

            // NetworkInformation already ends each adapter with a blank line, so no line break is
            // added after it here.
            EnvironmentReport.Append(NetworkInformation());

            EnvironmentReport.Append("Version: \t\t\t");
            EnvironmentReport.AppendLine(Assembly.GetExecutingAssembly().GetName().Version.ToString());

            EnvironmentReport.Append("Inst name: \t\t\t");
            EnvironmentReport.AppendLine(DK.ShortName);

            EnvironmentReport.Append("Server: \t\t\t");
            EnvironmentReport.AppendLine(DK.Server);

            // The manual proxy address is printed only when ProxySetting equals 2. Any other value
            // leaves the line out entirely.
            if(DK.ProxySetting == 2)
            {
                EnvironmentReport.Append("Manual Proxy Server: \t");
                EnvironmentReport.AppendLine(DK.ProxyAddress);
            }

            EnvironmentReport.Append("Operating System: \t");
            EnvironmentReport.AppendLine(Environment.OSVersion.ToString());

            EnvironmentReport.Append("Current UI Culture: \t");
            EnvironmentReport.AppendLine(System.Threading.Thread.CurrentThread.CurrentUICulture.ToString());

            EnvironmentReport.Append("Current Culture: \t\t");
            EnvironmentReport.AppendLine(System.Threading.Thread.CurrentThread.CurrentCulture.ToString());

            EnvironmentReport.Append("3.5 SP1 Present: \t\t");
            // The runtime revision alone decides this line: a revision above 1434 prints Yes, and
            // 1434 itself or lower prints No.
            if (Environment.Version.Revision > 1434)
            {
                EnvironmentReport.AppendLine("Yes");
            }
            else
            {
                EnvironmentReport.AppendLine("No");
            }

            EnvironmentReport.Append("CLR Version: \t\t");
            EnvironmentReport.AppendLine(Environment.Version.ToString());

            EnvironmentReport.Append("IE Version: \t\t");
            EnvironmentReport.AppendLine(HTTPRegistry.GetRegEntString("Version", Key));
            
            EnvironmentReport.Append("Office Version: \t\t");
            // PowerPointVersion fills major and build by reference, but only its returned text is
            // used here. An empty result leaves just the label.
            int major = 0, build = 0;
            string powerPointVersion = PowerPointVersion(ref major, ref build);
            EnvironmentReport.Append(powerPointVersion);
            // A known version string gets its release label through AppendLine. Any other value,
            // empty included, still needs the bare AppendLine below to end the line.
            if (powerPointVersion == "12.0.4518.1014")
            {
                EnvironmentReport.AppendLine(" - Office 2007 RTM");
            }
            else if (powerPointVersion == "12.0.6211.1000")
            {
                EnvironmentReport.AppendLine(" - Office 2007 SP1");
            }
            else if (powerPointVersion == "12.0.6425.1000")
            {
                EnvironmentReport.AppendLine(" - Office 2007 SP2");
            }
            else if (powerPointVersion == "14.0.4763.1000")
            {
                EnvironmentReport.AppendLine(" - Office 2010 RTM");
            }
            else
            {
                EnvironmentReport.AppendLine();
            }

            EnvironmentReport.Append("System type: \t\t");
            if (Environment.Is64BitOperatingSystem)
            {
                EnvironmentReport.AppendLine("64 bit");
            }
            else
            {
                EnvironmentReport.AppendLine("32 bit");
            }

            // One try covers every WMI query below. An exception anywhere outside the video
            // section stops the remaining sections (memory, system, processor, install state,
            // services, processes) and writes the exception text instead.
            try
            {
                ManagementObjectSearcher searcher = new ManagementObjectSearcher("select * from Win32_OperatingSystem");

                using (ManagementObjectCollection results = searcher.Get())
                foreach (ManagementObject managementObject in results)
                {
                    EnvironmentReport.Append("Free Physical Memory: \t");
                    // FreePhysicalMemory is given in kilobytes, so dividing by 1024 gives
                    // megabytes: 2097152 becomes 2048MB. Integer division drops any remainder.
                    EnvironmentReport.AppendLine(Convert.ToString(Convert.ToUInt64(managementObject["FreePhysicalMemory"]) / 1024) + "MB");
                }

                // Each searcher is disposed before the variable is reused for the next query,
                // because the using blocks dispose only the result collections.
                searcher.Dispose();
                searcher = new ManagementObjectSearcher("select * from Win32_ComputerSystem");

                using (ManagementObjectCollection results = searcher.Get())
                foreach (ManagementObject managementObject in results)
                {
                    EnvironmentReport.Append("Total Physical Memory: \t");
                    // TotalPhysicalMemory is given in bytes, so it is divided by 1048576:
                    // 8589934592 becomes 8192MB.
                    EnvironmentReport.AppendLine(Convert.ToString(Convert.ToUInt64(managementObject["TotalPhysicalMemory"]) / 1048576) + "MB");

                    EnvironmentReport.Append("System Manufacturer: \t");
                    EnvironmentReport.AppendLine(managementObject["Manufacturer"].ToString());

                    EnvironmentReport.Append("Model: \t\t\t");
                    EnvironmentReport.AppendLine(managementObject["Model"].ToString());
                }

                searcher.Dispose();
                searcher = new ManagementObjectSearcher("select * from win32_videocontroller");

                {
                    // counter numbers the video controllers from 1, in the order WMI returns them.
                    int counter = 0;
                    EnvironmentReport.AppendLine();

                    // The video queries have their own catch. A graphics failure adds one error
                    // line, and the processor, install-state, service and process sections still
                    // run.
                    try
                    {
                        using (ManagementObjectCollection results = searcher.Get())
                        foreach (ManagementObject managementObject in results)
                        {
                            counter++;
                            EnvironmentReport.Append("Monitor \t\t");
                            EnvironmentReport.AppendLine(counter.ToString());

                            EnvironmentReport.Append("Video Adapter Name: \t");
                            EnvironmentReport.AppendLine(managementObject["Caption"].ToString());
                            EnvironmentReport.AppendLine("Video Driver Version: \t" + managementObject["DriverVersion"]);
                            EnvironmentReport.AppendLine("Video Adapter File: \t" + managementObject["InstalledDisplayDrivers"]);
                            // A controller whose resolution values can't be turned into text fails
                            // only this line, which then prints an error. That controller's other
                            // lines stay in the report.
                            try
                            {
                                EnvironmentReport.AppendLine("Screen Resolution: \t" + managementObject["CurrentHorizontalResolution"].ToString() + "x" + managementObject["CurrentVerticalResolution"].ToString() + "x" + managementObject["CurrentBitsPerPixel"].ToString());
                            }
                            catch
                            {
                                EnvironmentReport.AppendLine("Screen Resolution: Error Getting Screen Resolution");
                            }
                        }
                    }
                    catch
                    {
                        EnvironmentReport.AppendLine("Error Getting Graphics Data");
                    }

                    searcher.Dispose();
                    searcher = new ManagementObjectSearcher("select Name from Win32_Processor");

                    // The counter is reset so that processors are numbered from 1 as well.
                    counter = 0;
                    EnvironmentReport.AppendLine();
                    using (ManagementObjectCollection results = searcher.Get())
                    foreach (ManagementObject managementObject in results)
                    {
                        counter++;
                        EnvironmentReport.AppendLine("Processor " + counter.ToString() + ": \t\t" + managementObject["Name"].ToString());
                    }

                 
                    // Fills InstallState with the service checks and sets catalogResult from
                    // netsh. The legacy check on the next line reads that catalog text, so this
                    // call must come first.
                    AppendInstallState(EnvironmentReport, InstallState, ref catalogResult);
                    // The legacy result goes into InstallState, not the environment section, so it
                    // appears under the Install State heading.
                    if(Utilities.OldUrlFilteringInstalled(catalogResult))
                      InstallState.AppendLine("NordeDor LSP (legacy):  \t\tERROR - Found in Winsock Catalog!!!");
                    else
                     InstallState.AppendLine("NordeDor LSP (legacy):  \t\tnot found (good)");
                    EnvironmentReport.AppendLine();
                    EnvironmentReport.AppendLine("Services: ");
                    EnvironmentReport.AppendLine();
                    // Services are written sorted by display name, each with its start mode and
                    // state.
                    AppendServices(EnvironmentReport);

                    searcher.Dispose();
                    searcher = new ManagementObjectSearcher("select * from Win32_Process");
                    EnvironmentReport.AppendLine();
                    EnvironmentReport.AppendLine("Processes: ");
                    EnvironmentReport.AppendLine();
                    // Processes are copied into a list because the WMI collection has no sort. The
                    // list is ordered by Name before printing.
                    List<ManagementObject> processList = new List<ManagementObject>();
                    using (ManagementObjectCollection results = searcher.Get())
                    foreach (ManagementObject managementObject in results)
                    {
                        processList.Add(managementObject);
                    }
                    searcher.Dispose();

                    processList.Sort(compareProcesses.sortAlphabetically());
                    foreach (ManagementObject managementObject in processList)
                    {
                        // WorkingSetSize is in bytes and is divided by 1024 for kilobytes. The
                        // embedded newline and tab put the working set on its own indented line.
                        EnvironmentReport.AppendLine("Name: \t" + managementObject["Name"].ToString() + "\n\t Working Set:\t" + Convert.ToString(Convert.ToUInt64(managementObject["WorkingSetSize"].ToString()) / 1024) + "KB");
                    }
                }

            }
            catch (Exception e)
            {
                EnvironmentReport.AppendLine();
                EnvironmentReport.AppendLine("Error retrieving WMI related information - Exception Below:");
                EnvironmentReport.AppendLine(e.ToString());
            }

            EnvironmentReport.AppendLine();
            EnvironmentReport.AppendLine("Loaded Assemblies: ");
            EnvironmentReport.AppendLine();
            // Lists the assembly names recorded as references in the executing assembly's
            // metadata, whether or not each has been loaded.
            AssemblyName[] assembliesUsed = Assembly.GetExecutingAssembly().GetReferencedAssemblies();
            foreach (AssemblyName item in assembliesUsed)
            {
                EnvironmentReport.AppendLine(item.ToString());
            }

            EnvironmentReport.AppendLine();
            EnvironmentReport.AppendLine("Winsock Catalog: ");
            EnvironmentReport.AppendLine();
            EnvironmentReport.AppendLine(catalogResult);

            // The final text puts the Install State section before the Environment Report section,
            // each under a dashed heading.
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(Environment.NewLine);
            sb.AppendLine("------------------");
            sb.AppendLine("Install State");
            sb.AppendLine("------------------");
            sb.AppendLine(Environment.NewLine);
            sb.AppendLine(InstallState.ToString());
           sb.AppendLine(Environment.NewLine);
            sb.AppendLine("------------------");
            sb.AppendLine("Environment Report");
            sb.AppendLine("------------------");
            sb.AppendLine(Environment.NewLine);
            sb.AppendLine(EnvironmentReport.ToString());
            sb.AppendLine();

            return sb.ToString();

        }

        /// <summary>
        /// Orders WMI service objects by their DisplayName text, using culture-sensitive string
        /// CompareTo. sortAlphabetically only returns a new instance for List.Sort.
        /// </summary>
        private class compareServices : IComparer<ManagementObject>
        {
            //Heres how you keep everything in one place.   
            public static IComparer<ManagementObject> sortAlphabetically()
            {
                return (new compareServices());
            }
            //Now the easy part
            public int Compare(ManagementObject x, ManagementObject y)
            {
                //Do all the needed comparisons   
                 return x["DisplayName"].ToString().CompareTo(y["DisplayName"].ToString());
            }
        }

        /// <summary>
        /// Orders WMI process objects by their Name text, using culture-sensitive string CompareTo.
        /// sortAlphabetically only returns a new instance for List.Sort.
        /// </summary>
        private class compareProcesses : IComparer<ManagementObject>
        {
            //Heres how you keep everything in one place.   
            public static IComparer<ManagementObject> sortAlphabetically()
            {
                return (new compareProcesses());
            }
            //Now the easy part
            public int Compare(ManagementObject x, ManagementObject y)
            {
                //Do all the needed comparisons   
                return x["Name"].ToString().CompareTo(y["Name"].ToString());
            }
        }
       /// <summary>
       /// Queries every Win32_Service entry and sorts the entries by display name. Each is written
       /// as a name line followed by indented start mode and state lines. The searcher is disposed
       /// when done.
       /// </summary>
       private static void AppendServices(StringBuilder EnvironmentReport)
       {


                // *Increased compatibility with certain virtualization techonlogies.
                using (ManagementObjectSearcher searcher = new ManagementObjectSearcher("select * from Win32_Service"))
                {
                    List<ManagementObject> servicesList = GetServices(searcher);
                    servicesList.Sort(compareServices.sortAlphabetically());
                    foreach (ManagementObject managementObject in servicesList)          
                    {
                        EnvironmentReport.AppendLine("Name: \t" + managementObject["DisplayName"].ToString() + "\n\t Start Mode: \t" + managementObject["StartMode"].ToString() + "\n\t State: \t" + managementObject["State"].ToString());
                      }
                }

       }

       /// <summary>
       /// Copies the searcher's results into a list, so they can be sorted after the WMI collection
       /// has been disposed.
       /// </summary>
       private static List<ManagementObject> GetServices(ManagementObjectSearcher searcher)
       {
            List<ManagementObject> ret = new List<ManagementObject>();           
                    using (ManagementObjectCollection results = searcher.Get())
                    foreach (ManagementObject item in results)
                    {
                    ret.Add(item);
                    }


            return ret;
        }

       /// <summary>
       /// Scans the services until one display name matches, ignoring case. The returned list then
       /// holds the display name, start mode and state, in that order. It is empty when no service
       /// matches. GetServiceState reads these entries by index.
       /// </summary>
       public static List<String> GetServiceInfo()
        {
             List<string> filteringstate = new List<string>(); ; //servicename, startmode,state;
             using (ManagementObjectSearcher searcher = new ManagementObjectSearcher("select * from Win32_Service"))
             {
                using (ManagementObjectCollection results = searcher.Get())
                foreach (ManagementObject item in results)
                {
                       // IsService adds to the list only on a match, so stopping at the first
                       // match keeps exactly three entries.
                       if (IsService(item, ref filteringstate))
                        { 
                            break;
                        }
                  }
             }
            return filteringstate;
        }

      /// <summary>
      /// Runs netsh winsock show catalog and returns its output, or an empty string if starting or
      /// reading fails. Standard output is read to the end before WaitForExit, so the child cannot
      /// stall on a full output pipe.
      /// </summary>
      private static String getCatalogResult()
      {
        string retCatalog = string.Empty;

          try
          {
              Process winsockExport = new Process();
              winsockExport.StartInfo.FileName = System.Environment.SystemDirectory + "\\netsh.exe";
              winsockExport.StartInfo.Arguments = "winsock show catalog";
              winsockExport.StartInfo.CreateNoWindow = true;
              winsockExport.StartInfo.RedirectStandardOutput = true;
              winsockExport.StartInfo.UseShellExecute = false;
              winsockExport.Start();

              retCatalog = winsockExport.StandardOutput.ReadToEnd();

              winsockExport.WaitForExit();

              winsockExport.Close();

          }
          catch (Exception e)
          {
             Log.WriteException(e);
          }

        return retCatalog;
      }

        /// <summary>
        /// Builds the install-state facts under the keys ServiceName, StartMode, State, Installed,
        /// UrlFiltering, WFPDriver and FilteringService. Nothing is added unless the service scan
        /// found a match. An empty dictionary therefore means the service is absent, and
        /// AppendInstallState checks this through Count.
        /// </summary>
        public static Dictionary<string,string> GetServiceState()
        {
          Dictionary<string,string> serviceState = new Dictionary<string,string>();
     
            try
            {
                List<string> lstServiceInfo = Utilities.GetServiceInfo();
                // Indexes 0 to 2 follow the order in which IsService adds the entries: display
                // name, start mode, state.
                if (lstServiceInfo != null && lstServiceInfo.Count > 0)
                {
                    serviceState.Add("ServiceName", lstServiceInfo[0]);
                    serviceState.Add("StartMode", lstServiceInfo[1]);
                    serviceState.Add("State", lstServiceInfo[2]);
                   
                    Common.InstallState state = new InstallState();
                    // Installed holds the text true only when the install state reports the
                    // monitor in use. Otherwise it holds a descriptive phrase rather than false.
                    if (state.UsingMonitor)
                        serviceState.Add("Installed", "true");
                    else
                        serviceState.Add("Installed", "Auto-update only (Monitor disabled)");
                        

                    string catalogResult = Utilities.getCatalogResult();

                    // getsc returns the raw sc.exe query output, or an empty string on failure,
                    // and scParse then reads an empty string as off.
                    string wfpState = Utilities.getsc("ntf");
                    string fsState = Utilities.getsc("netserver");

                    // UrlFiltering is true only when both outputs contain RUNNING. For example, a
                    // running first service with a stopped second gives false.
                    serviceState.Add("UrlFiltering", wfpState.Contains("RUNNING") && fsState.Contains("RUNNING") ? "true" : "false");
                    serviceState.Add("WFPDriver", scParse(wfpState));
                    serviceState.Add("FilteringService", scParse(fsState));
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
            return serviceState;
        }

        /// <summary>
        /// Runs sc.exe query for one service name and returns its whole output. Double quotes are
        /// stripped from the name so that it stays a single quoted argument, and null becomes an
        /// empty name. On any failure the exception is logged and an empty string is returned.
        /// </summary>
        public static string getsc(string servname)
        {
            string scOutput = string.Empty;

            try
            {
                Process scQuery = new Process();
                scQuery.StartInfo.FileName = System.Environment.SystemDirectory + "\\sc.exe";
                scQuery.StartInfo.Arguments = "query \"" + (servname ?? string.Empty).Replace("\"", string.Empty) + "\"";
                scQuery.StartInfo.CreateNoWindow = true;
                scQuery.StartInfo.RedirectStandardOutput = true;
                scQuery.StartInfo.UseShellExecute = false;
                scQuery.Start();

                // Output is read to the end before waiting, so the child process cannot block on a
                // full output pipe while this thread waits for it to exit.
                scOutput = scQuery.StandardOutput.ReadToEnd();

                scQuery.WaitForExit();

                scQuery.Close();

            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }

            return scOutput;
        }



        /// <summary>
        /// Maps sc.exe output to one word. Any RUNNING text gives installed; otherwise text
        /// containing 1060 gives uninstalled; anything else gives off. The empty string that getsc
        /// returns on failure gives off.
        /// </summary>
        public static string scParse(string scStack)
        {

            if (scStack.Contains("RUNNING"))
                return "installed";

            if (scStack.Contains("1060"))
                return "uninstalled";
            else
                return "off";
            
        }

        /// <summary>
        /// Writes the install-state section from GetServiceState's dictionary. An empty dictionary
        /// prints Installed as false plus a not-installed line. A non-empty dictionary must carry
        /// all seven keys, because each one is read with the indexer.
        /// </summary>
        public static void AppendInstallState(Dictionary<string,string> serviceState, StringBuilder sb)
        {
          sb.AppendLine("Monitor Service Installed:\t" + ((serviceState.Count > 0) ? serviceState["Installed"] : "false"));
       
          if(serviceState.Count > 0)     
          {
           
                sb.AppendLine("Name:\t\t\t" + serviceState["ServiceName"]);
                sb.AppendLine("Start Mode:\t\t" + serviceState["StartMode"]);
                sb.AppendLine("State:\t\t\t" + serviceState["State"]);

                 string ufstring = "Old URL Filtering Installed:\t";
                // Any value other than exactly true counts as not installed and prints false
                // (GOOD).
                if (serviceState["UrlFiltering"] != "true")
                    ufstring += "false (GOOD)";
                else
                    ufstring += "true (BAD)"; ;
                
                sb.AppendLine(ufstring);
                // The WFP and filtering lines appear unless UrlFiltering is exactly false. With
                // the values GetServiceState writes, that means only when it is true.
                if(serviceState["UrlFiltering"] != "false")
                {
                    sb.AppendLine("WFP Installed:\t\t" + serviceState["WFPDriver"]);
                    sb.AppendLine("Filtering Service:\t\t" + serviceState["FilteringService"]);
                }
            }
            else
            {
                sb.AppendLine("Monitor Service NOT Installed");

            }
        }

         /// <summary>
         /// Runs the service checks into InstallState and reads the Winsock catalog into
         /// catalogResult by reference. GenerateEnvironmentReport relies on catalogResult being set
         /// here for its legacy check and its catalog section.
         /// </summary>
         private static void AppendInstallState(StringBuilder EnvironmentReport, StringBuilder InstallState, ref string catalogResult )
        {
      
             Dictionary<string, string>serviceState;
             serviceState = Utilities.GetServiceState();

             AppendInstallState(serviceState, InstallState);
             // The current value is passed in as a fallback: if netsh fails, GetWinsockCatalog
             // hands it back unchanged.
             catalogResult = GetWinsockCatalog(catalogResult);
             EnvironmentReport.AppendLine();

         }

         /// <summary>
         /// Runs the same netsh command as getCatalogResult, but on failure it returns the string
         /// it was given rather than an empty one.
         /// </summary>
         private static string GetWinsockCatalog(string catalogResult)
         {
             try
             {
                 Process winsockExport = new Process();
                 winsockExport.StartInfo.FileName = System.Environment.SystemDirectory + "\\netsh.exe";
                 winsockExport.StartInfo.Arguments = "winsock show catalog";
                 winsockExport.StartInfo.CreateNoWindow = true;
                 winsockExport.StartInfo.RedirectStandardOutput = true;
                 winsockExport.StartInfo.UseShellExecute = false;
                 winsockExport.Start();

                 catalogResult = winsockExport.StandardOutput.ReadToEnd();

                 winsockExport.WaitForExit();

                 winsockExport.Close();

             }
             catch (Exception e)
             {
                 Log.WriteException(e);
             }
             return catalogResult;
         }
      
       /// <summary>
       /// Matches a WMI service against one fixed display name by comparing lowercased text. On a
       /// match it prints every property to the console, appends the display name, start mode and
       /// state to data, and returns true. Otherwise data is left untouched and false is returned.
       /// </summary>
       public static bool IsService(ManagementObject vc, ref List<string> data)
       {
           bool retVal = false;
           
                  if (vc["DisplayName"].ToString().ToLower() == "Interaction Services".ToLower())
                  {
                  
                      foreach (PropertyData pd in vc.Properties)
                      {
                          Console.WriteLine("{0}: {1}", pd.Name, pd.Value);
                      }
                      retVal = true;
                      data.Add( vc["DisplayName"].ToString());
                      data.Add( vc["StartMode"].ToString());
                      data.Add(vc["State"].ToString());
                  }
               
            return retVal;
       }

       public static bool UrlFilteringInstalled(ref string catalogResult)
       {
           bool bFound = false;
                                       
            return bFound;
        }

        /// <summary>
        /// Lowercases the catalog text before looking for the DLL name, so letter case in the netsh
        /// output doesn't matter. A null catalog throws inside the try, is logged, and yields
        /// false.
        /// </summary>
        public static bool OldUrlFilteringInstalled(string catalogResult)
        {
          bool bFound = false;
            try
            {
                bFound = catalogResult.ToLower().Contains("msafdlsp.dll");
               }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
      
            
            return bFound;
        }

        /// <summary>
        /// Lists only Ethernet and wireless adapters. Each gets its name, description, status,
        /// unicast addresses, a MAC line and a blank separator line. Adapters of any other type are
        /// skipped.
        /// </summary>
        public static string NetworkInformation()
        {
            StringBuilder netInfo = new StringBuilder();

            NetworkInterface[] nics = NetworkInterface.GetAllNetworkInterfaces();

            foreach (NetworkInterface adapter in nics)
            {
                if (adapter.NetworkInterfaceType == NetworkInterfaceType.Ethernet
                    || adapter.NetworkInterfaceType == NetworkInterfaceType.Wireless80211)
                {

                    netInfo.AppendLine(String.Format("Adapter Name: \t\t{0}", adapter.Name));
                    netInfo.AppendLine(String.Format("Description: \t\t{0}", adapter.Description));
                    netInfo.AppendLine(String.Format("Current Status:\t\t{0}", adapter.OperationalStatus.ToString()));

                    IPInterfaceProperties properties = adapter.GetIPProperties();
                    UnicastIPAddressInformationCollection uniCast = properties.UnicastAddresses;
                    if (uniCast != null)
                    {
                        foreach (UnicastIPAddressInformation uni in uniCast)
                        {
                            // Only IPv4 and IPv6 addresses are printed. Any other address family
                            // is skipped without a line.
                            if (uni.Address.AddressFamily == AddressFamily.InterNetwork)
                            {
                                netInfo.AppendLine(String.Format("IPv4 Address: \t\t{0}", uni.Address));
                            }
                            else if (uni.Address.AddressFamily == AddressFamily.InterNetworkV6)
                            {
                                netInfo.AppendLine(String.Format("IPv6 Address: \t\t{0}", uni.Address));
                            }
                        }
                    }

                    // The raw PhysicalAddress text is handed by reference to MacAddr.MakeAMacAddr,
                    // and whatever text it leaves is what gets printed.
                    String macAddress = adapter.GetPhysicalAddress().ToString();
                    MacAddr.MakeAMacAddr(ref macAddress);
                    netInfo.AppendLine(String.Format("MAC Address: \t\t{0}", macAddress));
                    netInfo.AppendLine();
                }
            }

            return netInfo.ToString();

        }

        /// <summary>
        /// Resizes a bitmap image to desired width and/or height
        /// </summary>
        /// <param name="PicWidth">The desired width</param>
        /// <param name="PicHeight">The desired height</param>
        /// <param name="Source">The image to resize</param>
        /// <returns>New bitmap of resized image.  Returns null in cause of error.</returns>
        public static Bitmap SquishSignature(int PicWidth, int PicHeight, Bitmap Source)
        {
            try
            {
                // When PicHeight is 0, the height follows the source's aspect ratio by integer
                // arithmetic: a width of 200 on a 400x100 source gives 200*100/400 = 50. A source
                // width of 0, a null source or a size that isn't positive throws, and the catch
                // turns that into a null return.
                if (PicHeight == 0)
                {
                    PicHeight = Convert.ToInt32((PicWidth * Source.Height) / Source.Width);
                }
                // The caller owns the returned bitmap. Only the Graphics used to draw into it is
                // disposed here.
                Bitmap Dest = new Bitmap(PicWidth, PicHeight);
                System.Drawing.Graphics gra = System.Drawing.Graphics.FromImage(Dest);
                gra.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;                
                gra.DrawImage(Source, new Rectangle(0, 0, PicWidth, PicHeight));
                gra.Dispose();
                return Dest;
            }
            catch (Exception ex)
            {
                ex.ToString();
                return null;
            }  
        }

        /// <summary>
        /// Captures the given region of the screen as a bitmap.
        /// </summary>
        /// <param name="ptop"></param>
        /// <param name="pleft"></param>
        /// <param name="pbottom"></param>
        /// <param name="pright"></param>
        /// <param name="rasterOp"></param>
        /// <returns></returns>
        public static Bitmap getScreenShot(int ptop, int pleft, int pbottom, int pright, int rasterOp)
        {
            // The copy starts at (pleft, ptop) on the desktop, while the size is the absolute
            // difference of the edges. Callers must therefore pass the top-left corner in ptop and
            // pleft, even though either order gives the same size.
            int top = ptop;
            int left = pleft;

            // Each GDI step logs a failure with the last Win32 error and carries on. Only a failed
            // DeleteDC throws.
            IntPtr workerDC = Win32.GetDC(Win32.GetDesktopWindow());
            if (workerDC == IntPtr.Zero)
            {
                Common.Log.WriteError("Error in GetDC" + Marshal.GetLastWin32Error().ToString());
            }

            IntPtr tempDC = Win32.CreateCompatibleDC(workerDC);
            if (tempDC == IntPtr.Zero)
            {
                Common.Log.WriteError("Error in CreateCompatibleDC" + Marshal.GetLastWin32Error().ToString());
            }

            SIZE size;
            size.cx = Math.Abs(pright - pleft);
            // Example: ptop 100 and pbottom 400 give a height of 300, and pleft 50 and pright 850
            // give a width of 800.
            size.cy = Math.Abs(ptop - pbottom);

            IntPtr tempBmp = Win32.CreateCompatibleBitmap(workerDC, size.cx, size.cy);
            if (tempBmp == IntPtr.Zero)
            {
                Common.Log.WriteError("Error in CreateCompatibleBitmap: " + Marshal.GetLastWin32Error().ToString());
            }

            // SelectObject returns the object it replaced. Keeping it lets the memory DC be
            // restored below before it is deleted, so the captured bitmap is no longer selected
            // when it is converted.
            IntPtr selectObj = Win32.SelectObject(tempDC, tempBmp);
            if (selectObj == IntPtr.Zero)
            {
                Common.Log.WriteError("Error in SelectObject: " + Marshal.GetLastWin32Error().ToString() );
            }         

            // rasterOp goes straight to BitBlt and decides how the screen pixels are combined into
            // the new bitmap.
            if (!Win32.BitBlt(tempDC, 0, 0, size.cx, size.cy, workerDC, left, top, rasterOp))
            {
                Common.Log.WriteError("Error in BitBlt: " + Marshal.GetLastWin32Error().ToString());
            }

            if (Win32.SelectObject(tempDC, selectObj) == IntPtr.Zero)
            {
                Common.Log.WriteError("Error in SelectObject (2): " + Marshal.GetLastWin32Error().ToString());
            }

            if (!Win32.DeleteDC(tempDC))
            {
                Common.Log.WriteError("Error in DeleteDC: " + Marshal.GetLastWin32Error().ToString());
                throw new Exception("failed to release mem Device context");
            }

            //release Device context and memory
            if (!Win32.ReleaseDC(Win32.GetDesktopWindow(), workerDC))
            {
                Common.Log.WriteError("Error in ReleaseDC: " + Marshal.GetLastWin32Error().ToString());
            }
            // FromHbitmap makes a GDI+ copy, so the GDI bitmap handle can be deleted straight
            // after. The returned Bitmap belongs to the caller.
            Bitmap bmp = System.Drawing.Image.FromHbitmap(tempBmp);           
            // Release the BMP resource from GDI (or we have a WIN32 Resource Leak)
            Win32.DeleteObject(tempBmp);
            GC.Collect();
            return bmp;
        }

        /// <summary>
        /// Reads a string value through the 32-bit registry view. It returns the value text when
        /// the read succeeds. It returns null when the key opens but the value can't be read. It
        /// returns an empty string when the key can't be opened or an exception is logged.
        /// </summary>
        public static string ReadRegKey(UIntPtr rootKey, string keyPath, string valueName)
        {
            const uint KEY_READ = 0x20019;
            const uint KEY_WOW64_32KEY = 0x0200;
            const uint ERROR_SUCCESS = 0;
            try
            {
                UIntPtr key;
                key = new UIntPtr();

                // http://msdn.microsoft.com/en-us/library/windows/desktop/dd374092.aspx
                uint mode = KEY_READ | KEY_WOW64_32KEY;

                // http://msdn.microsoft.com/en-us/library/windows/desktop/ms724897.aspx

                if (Win32.RegOpenKeyEx(rootKey, keyPath, 0, mode, out key) == ERROR_SUCCESS)
                {
                    // pdwBufSize is passed by reference: it starts as the capacity given to
                    // lpData, and the query rewrites it with the size it actually filled.
                    uint pdwBufSize = 1024;  // ought to be plenty
                    uint pdwValueType;
                    string retString = null;

                    // http://msdn.microsoft.com/en-us/library/windows/desktop/ms724865.aspx
                    StringBuilder lpData = new StringBuilder((int)pdwBufSize);
                    if (Win32.RegQueryValueEx(key, valueName, 0, out pdwValueType, lpData, ref pdwBufSize) == ERROR_SUCCESS)
                    {
                        
                        retString = lpData.ToString();
                    }
                    Win32.RegCloseKey(key);
                    return retString;
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
            return string.Empty;            
        }

        /// <summary>
        /// Reads Office's LastProduct version text, trying 15.0, then 14.0, then 12.0, and stops at
        /// the first non-empty value. All of this runs inside a Wow64RedirectionBlocker scope that
        /// is disposed on return. For 14.0.4763.1000 it sets major to 14 and build to 4763 and
        /// returns the whole string. When no version is found, or parsing throws, it returns an
        /// empty string.
        /// </summary>
        public static string PowerPointVersion(ref int major, ref int build)
        {
            using (Wow64RedirectionBlocker blocker = new Wow64RedirectionBlocker())
            {
                try
                {
                    string[] versions = { "15.0", "14.0", "12.0" };
                    string key = @"SOFTWARE\Microsoft\Office\{0}\Common\ProductVersion";

                    foreach (string version in versions)
                    {
                        string lastProductKey = string.Format(key, version);
                        string powerPointVersion = HTTPRegistry.GetRegEntString("LastProduct", lastProductKey);
                        // On a 64-bit system, an empty result from the normal lookup is retried
                        // through GetRegEntStringWow before the next version is tried.
                        if (powerPointVersion == string.Empty && Environment.Is64BitOperatingSystem)
                        {
                            powerPointVersion = HTTPRegistry.GetRegEntStringWow("LastProduct", lastProductKey);
                        }
                        if (!String.IsNullOrEmpty(powerPointVersion))
                        {
                            string[] values = powerPointVersion.Split('.');
                            // major is set before build is parsed. A value with fewer than three
                            // parts therefore leaves major changed, even though the exception then
                            // makes the method return an empty string.
                            major = Convert.ToInt32(values[0]);
                            build = Convert.ToInt32(values[2]);
                            return powerPointVersion;
                        }
                    }
                }
                catch (Exception)
                {
                }
                return string.Empty;
            }
        }
    }
}
