/*
 * Describes one launchable program as an XML-serializable record: the root element is APP and each
 * setting is an attribute. It also supplies static helpers that collect Start Menu files, build a
 * cached list of built-in default entries and find the install directory in the registry. The
 * public constructor fills every serialized field from the executable on disk, and falls back to
 * string parsing when the file or version lookups throw. The icon is loaded lazily and at most
 * once per instance. Equals and GetHashCode rest only on AppPath compared case-insensitively, so
 * two entries whose paths differ only in letter case are equal.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Xml.Serialization;
using System.Xml;
using System.Drawing;
using System.Diagnostics;

namespace NordeDor.Common
{
    [Serializable]
    [XmlRoot("APP")]
    public class ApplicationInfo
    {
        string m_Arguments = string.Empty;
        string m_Description = string.Empty;
        string m_TargetPath = string.Empty;
        Icon _AppIcon = null;
        string m_AppPath = string.Empty;
        string m_AppName = string.Empty;
        string m_AppFileName = string.Empty;
        string m_WorkingDirectory = string.Empty;
        string m_FileExtention = string.Empty;
        string m_FileInternalName = string.Empty;
        /// <summary>
        /// Set once an icon lookup has been tried, so AppIcon does not retry extraction on every
        /// read even when the lookup found nothing.
        /// </summary>
        bool m_IconCache = false;
        bool m_DefaultApp = false;
        /// <summary>
        /// Kept when XmlSerializer builds the object from XML that lacks a WDS attribute; the path
        /// constructor also sets 2.
        /// </summary>
        int m_WindowStyle = 2;
        bool m_64bits = false;
        string m_ProgramFilesLocation = string.Empty;
        bool m_AppPathInProgramFiles = false;
        int m_SystemVersionMajor = 5;
        bool m_NewApp = false;
        /// <summary>
        /// Shared cache behind GetDefaultApps; it is null until the first read and is never rebuilt
        /// afterwards.
        /// </summary>
        static List<ApplicationInfo> m_defaultApps = null;

        /// <summary>
        /// XmlSerializer needs this public parameterless constructor; fields keep their
        /// initializers until the attributes are read.
        /// </summary>
        public ApplicationInfo() { }

        /// <summary>
        /// Used by GetDefaultApps to tag built-in entries; the flag is set after the path
        /// constructor has filled everything else.
        /// </summary>
        ApplicationInfo(string inName, string inAppPath, bool bDefaultApp)
            : this(inName, inAppPath)
        {
            this.IsDefaultApp = bDefaultApp;
        }

        public ApplicationInfo(string inName, string inAppPath)
        {
            this.Name = inName;
            this.AppPath = inAppPath;
            // Icon.ExtractAssociatedIcon throws for a path that does not exist, so a missing file
            // makes the constructor throw here, before any of the fallbacks below run.
            this.AppIcon = Icon.ExtractAssociatedIcon(inAppPath);            
            this.Arguments = string.Empty;
            // The working directory is the folder that holds the executable, e.g. C:\Tools for
            // C:\Tools\app.exe.
            this.WorkingDirectory = Directory.GetParent(inAppPath).FullName;
            this.TargetPath = inAppPath;
            this.WindowStyle = 2;            
            // These record the bitness of the current process and the OS major version at creation
            // time, not properties of the target executable.
            this.is64Bits = (IntPtr.Size == 8);
            this.SystemVersionMajor = Environment.OSVersion.Version.Major;
            try
            {
                FileInfo fi = new FileInfo(inAppPath);

                this.FileName = fi.Name;
                // FileInfo.Extension includes the dot, so ".exe" becomes "exe"; a name with no
                // extension gives "" because LastIndexOf returns -1 and Substring(0) keeps the
                // empty string.
                this.FileExt = fi.Extension.Substring(fi.Extension.LastIndexOf(".") + 1);
            }
            catch
            {
                // Fallback when FileInfo rejects the path: the name is the text after the last
                // backslash and the extension is the text after its last dot, so a name with no
                // dot, such as "tool", becomes its own FileExt; if this also throws, whatever was
                // not assigned stays empty.
                try
                {
                    this.FileName = inAppPath.Substring(inAppPath.LastIndexOf("\\") + 1);
                    this.FileExt = this.FileName.Substring(this.FileName.LastIndexOf(".") + 1);
                }
                catch { } //Unknown format                
            }

            try
            {
                // InternalName uses the version resource's internal name when it has one, and
                // otherwise FileName, also when reading the version info throws.
                FileVersionInfo fv = FileVersionInfo.GetVersionInfo(inAppPath);
                if (!string.IsNullOrEmpty(fv.InternalName))
                {
                    this.InternalName = fv.InternalName;
                }
                else { this.InternalName = this.FileName; }
            }
            catch { this.InternalName = this.FileName; }                                                       
        }


        #region "Serialized Properties"
        #region "Public Fields"

        [XmlAttribute("ARG")]
        public string Arguments
        {
            get { return m_Arguments; }
            set { m_Arguments = value; }
        }

        [XmlAttribute("DSC")]
        public string Description
        {
            get { return m_Description; }
            set { m_Description = value; }
        }

        [XmlAttribute("TGP")]
        public string TargetPath
        {
            get { return m_TargetPath; }
            set { m_TargetPath = value; }
        }

        [XmlAttribute("APP")]
        public string AppPath
        {
            get { return m_AppPath; }
            set { m_AppPath = value; }
        }
        [XmlAttribute("WKD")]
        public string WorkingDirectory
        {
            get { return m_WorkingDirectory; }
            set { m_WorkingDirectory = value; }
        }

        [XmlAttribute("WDS")]
        public int WindowStyle
        {
            get { return m_WindowStyle; }
            set { m_WindowStyle = value; }
        }

        [XmlAttribute("NME")]
        public string Name
        {
            get { return m_AppName; }
            set { m_AppName = value; }
        }

        [XmlAttribute("AFN")]
        public string FileName
        {
            get { return m_AppFileName; }
            set { m_AppFileName = value; }
        }

        [XmlAttribute("EXT")]
        public string FileExt
        {
            get { return m_FileExtention; }
            set { m_FileExtention = value; }
        }

        [XmlAttribute("FIN")]
        public string InternalName
        {
            get { return m_FileInternalName; }
            set { m_FileInternalName = value; }
        }

        [XmlIgnore]
        [Obsolete]
        public bool isAppPathInProgramFiles
        {
            get { return m_AppPathInProgramFiles; }
            set { m_AppPathInProgramFiles = value; }
        }

        [XmlIgnore]
        [Obsolete]
        public string ProgramFilesLocation
        {
            get { return m_ProgramFilesLocation; }
            set { m_ProgramFilesLocation = value; }
        }

        [XmlAttribute("X64")]
        public bool is64Bits
        {
            get { return m_64bits; }
            set { m_64bits = value; }
        }

        [XmlAttribute("SVM")]
        public int SystemVersionMajor
        {
            get { return m_SystemVersionMajor; }
            set { m_SystemVersionMajor = value; }
        }
        #endregion
        #region "Properties"
        [XmlIgnore]
        public string CleanName
        {
            get
            {
                string clean = string.Empty;
                try
                {
                    // Strips the extension and its dot: "notepad.exe" with FileExt "exe" gives
                    // LastIndexOf 8, minus 1, so Substring(0, 7) = "notepad". If FileExt is not
                    // found the length becomes -2 and Substring throws, which the catch turns into
                    // FileName.
                    clean = string.IsNullOrEmpty(FileExt) ? FileName : FileName.Substring(0, FileName.LastIndexOf(FileExt) - 1);
                }
                catch { clean = FileName; }
                return clean;
            }
        }

        [XmlIgnore]
        public string AppPathTranslated
        {
            get
            {
                string strAppPath = AppPath;
                try
                {
                    // Swaps between the two Program Files folder names, one direction per call:
                    // "C:\Program Files\App\a.exe" becomes "C:\Program Files (x86)\App\a.exe", and
                    // the reverse. "\Program Files\" cannot match inside "\Program Files (x86)\",
                    // because a space follows "Files" there.
                    string nt64exe = "\\Program Files (x86)\\";
                    string nt32exe = "\\Program Files\\";
                    if (strAppPath.Contains(nt32exe))
                    {
                        strAppPath = strAppPath.Replace(nt32exe, nt64exe);
                    }
                    else if (strAppPath.Contains(nt64exe))
                    {
                        strAppPath = strAppPath.Replace(nt64exe, nt32exe);
                    }
                }
                catch (Exception ex) { Log.WriteException(ex); }
                // A null AppPath makes Contains throw; the exception is logged and null is
                // returned.
                return strAppPath;
            }                       
        }

        [XmlIgnore]
        public Icon AppIcon
        {
            get
            {
                // Extraction runs at most once per instance because the finally sets m_IconCache
                // even when the file is missing or extraction throws; later reads then return null
                // without retrying. An icon assigned through the setter is returned as it is.
                if (!m_IconCache && _AppIcon == null)
                {
                    try
                    {
                        if (File.Exists(AppPath))
                        {
                            _AppIcon = Icon.ExtractAssociatedIcon(AppPath);
                        }
                    }
                    catch (Exception ex) { Log.WriteException(ex); } //not an exe
                    finally
                    {
                        m_IconCache = true;
                    }
                }
                return _AppIcon;
            }
            set
            {
                _AppIcon = value;
            }
        }

        [XmlIgnore]
        public static List<ApplicationInfo> GetDefaultApps
        {
            get
            {
                // Built on first read and shared by all callers. If creating one entry throws, the
                // exception is logged and the list keeps only the entries added before it, with no
                // later rebuild.
                if (m_defaultApps == null)
                {
                    m_defaultApps = new List<ApplicationInfo>();
                    try
                    {
                        // The first entry's path comes from the registry-derived install
                        // directory; the second comes from the Program Files folder as seen by the
                        // current process.
                        m_defaultApps.Add(new ApplicationInfo("*NordeDor", (getNordeDorInstallDirectory() + "\\NordeDor.exe"), true));
                        m_defaultApps.Add(new ApplicationInfo("*Internet Explorer", Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + "\\Internet Explorer\\iexplore.exe", true));
                    }
                    catch( Exception ex )
                    {
                        Log.WriteException(ex);
                    }
                }
                return m_defaultApps;
            }
        }

        [XmlIgnore]
        public bool isNewApp {
            get { return m_NewApp; }
            set { m_NewApp = value; }
        }

        [XmlIgnore]
        public bool IsDefaultApp {
            get { return m_DefaultApp; }
            set { m_DefaultApp = value; }
        }
        #endregion
        #endregion

        #region "Overrides"
        public override string ToString()
        {
            if (string.IsNullOrEmpty(this.Description))
                return this.Name;
            else
                return this.Description;
        }

        /// <summary>
        /// Compares AppPath with InvariantCultureIgnoreCase, the same comparer GetHashCode uses, so
        /// equal objects also hash alike.
        /// </summary>
        public override bool Equals(object obj)
        {            
            return this.AppPath.Equals(((ApplicationInfo)obj).AppPath,StringComparison.InvariantCultureIgnoreCase);

        }

        public override int GetHashCode()
        {
            // A null AppPath hashes like the empty string.
            return StringComparer.InvariantCultureIgnoreCase.GetHashCode(this.AppPath ?? string.Empty);
        }
        #endregion

        #region "Local Functions"

        #region  "Get local Program Menu Items"
        public static List<FileInfo> GetStartMenuInfo()
        {


            string winapp = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);

            // Version 6 or later keeps the all-users Start Menu under CommonApplicationData;
            // earlier versions use %allusersprofile%\Start Menu.
            string allusersProfileStart = (Environment.OSVersion.Version.Major >= 6) ? winapp + "\\Microsoft\\Windows\\Start Menu" : Environment.ExpandEnvironmentVariables("%allusersprofile%") + "\\Start Menu";

            string currentUserStart = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu);

            FileSystemInfo[] IDs = null;
            // Both calls append to one array; a folder that cannot be read is logged and skipped,
            // leaving IDs as it was.
            GetFileSystemInfos(allusersProfileStart, ref IDs);
            GetFileSystemInfos(currentUserStart, ref IDs);

            // Only top-level entries that are directories are expanded, so shortcuts placed
            // directly in either Start Menu root are left out; each expanded directory contributes
            // every file in its subtree.
            return IDs.Where(f => ((f.Attributes & FileAttributes.Directory) == FileAttributes.Directory))
                      .SelectMany(f => flattenDirectoryTreeToFiles(new DirectoryInfo(f.FullName))).ToList();
        }

        static IEnumerable<FileInfo> flattenDirectoryTreeToFiles(DirectoryInfo dir)
        {
            // Depth-first: files from nested subfolders come before the folder's own files.
            return dir.GetDirectories().SelectMany(flattenDirectoryTreeToFiles).Concat(dir.GetFiles());

        }

        public static void GetFileSystemInfos(string inPath, ref FileSystemInfo[] fsi)
        {
            try
            {
                DirectoryInfo programMenu = new DirectoryInfo(inPath);

                FileSystemInfo[] newFSi = programMenu.GetFileSystemInfos();
                // The first successful call adopts the new array; later calls copy the old entries
                // and then the new ones into a larger array, e.g. 3 and 5 entries give 8 with the
                // old ones first.
                if( ( fsi != null ) && ( fsi.Length > 0 ) ) 
                {
                    FileSystemInfo[] fsiCombined = new FileSystemInfo[fsi.Length + newFSi.Length];
                    fsi.CopyTo(fsiCombined, 0);
                    newFSi.CopyTo(fsiCombined, fsi.Length);
                    fsi = fsiCombined;
                }
                else
                {
                    fsi = newFSi;
                }
            }

            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        #endregion

        #region "Program Listings"
        /// <summary>
        /// Returns null when AppPath is not an existing file. Otherwise the listing's fields are
        /// filled in order, and if a step throws, the partly filled listing is still returned.
        /// </summary>
        public ProgramListing getProgramListing()
        {
            ProgramListing pd = null;
            if (File.Exists(this.AppPath))
            {
                pd = new ProgramListing();
                try
                {
                    FileVersionInfo fv = FileVersionInfo.GetVersionInfo(this.AppPath);
                    pd.progInternalName = string.Empty;
                    if (!string.IsNullOrEmpty(fv.InternalName))
                    {
                        pd.progInternalName = fv.InternalName;
                    }
                    pd.progTitle = this.ToString();
                    try
                    {
                        // If getIconBytes fails, the error is logged and the rest of the listing
                        // is still filled.
                        pd.Icon = ProgramBlockPolicy.getIconBytes(this.AppPath);
                    }
                    catch (Exception ex) { Log.WriteException(ex); } //not an exe
                    // Without a version internal name, the file name after the last backslash is
                    // used, e.g. "C:\Apps\tool.exe" gives "tool.exe".
                    if (pd.progInternalName.Trim() == string.Empty)
                    {
                        int nLastSlash = this.AppPath.LastIndexOf("\\");
                        if ((nLastSlash + 1) <= this.AppPath.Length)
                        {
                            pd.progInternalName = this.AppPath.Substring(nLastSlash + 1);
                        }
                    }
                    // The title comes from ToString (Description, else Name); if that is empty,
                    // the internal name is used.
                    if (string.IsNullOrEmpty(pd.progTitle))
                    {
                        pd.progTitle = pd.progInternalName;
                    }
                }
                catch (Exception ex) { Log.WriteException(ex); } // Non executables
            }
            return pd;
        } 
        #endregion

        #endregion

        #region "Static Functions"
        public static string getNordeDorInstallDirectory()
        {
            const string defaultInstallDirectory = "C:\\Program Files\\NordeDor\\Client";
            string strBaseKey = "SOFTWARE\\NordeDor";

            try
            {
                HTTPRegistry.OpenKey(strBaseKey);
                string reg_val = HTTPRegistry.GetRegEntString("ClientLocation", strBaseKey);
                // "Client" is appended with no separator, so a stored "D:\Apps\NordeDor\" becomes
                // "D:\Apps\NordeDor\Client"; an empty value or any exception returns the default
                // path.
                if (reg_val != string.Empty)
                {
                    reg_val += "Client";
                    return reg_val;
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            } //no install directory in registry
            return defaultInstallDirectory;
        }

        /// <summary>
        /// Reads the same key and value as getNordeDorInstallDirectory and returns the same result.
        /// </summary>
        public static string getMonitorInstallDirectory()
        {
            const string defaultInstallDirectory = "C:\\Program Files\\NordeDor\\Client";
            string strBaseKey = "SOFTWARE\\NordeDor";

            try
            {
                HTTPRegistry.OpenKey(strBaseKey);
                string reg_val = HTTPRegistry.GetRegEntString("ClientLocation", strBaseKey);
                if (reg_val != string.Empty)
                {
                    reg_val += "Client";
                    return reg_val;
                }
            }
            catch (Exception ex) { Log.WriteException(ex); } //no install directory in registry
            return defaultInstallDirectory;
        }
        #endregion
    }

}
