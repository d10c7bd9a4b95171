using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using Microsoft.Win32;

using NordeDor.Interop;
using NordeDor.Common;

namespace NordeDor.Monitor.Util
{
    /// <summary>
    /// Watches launcher and app visibility through the AppVisibility COM object plus display and
    /// preference changes, and raises DesktopChanged for each.
    /// </summary>
    public class DesktopDetector : IAppVisibilityEvents, IDisposable
    {
        #region Private Variables

        private IAppVisibility _appVisibility;
        private int advisoryId;
        public bool LauncherVisible;

        #endregion Private Variables

        #region Constructors

        public DesktopDetector()
        {

            // Watch for orientation or size changes.
            SystemEvents.DisplaySettingsChanged += new EventHandler(SystemEvents_DisplaySettingsChanged);
            SystemEvents.UserPreferenceChanged += new UserPreferenceChangedEventHandler(SystemEvents_UserPreferenceChanged);

            // The constructor's entry point into the AppVisibility IDLs.
            Type t = Type.GetTypeFromCLSID(new Guid("7E5FE3D9-985F-4908-91F9-EE19F9FD1514"));
            // Advise registers this object for callbacks; Dispose must Unadvise with the same
            // advisoryId.
            _appVisibility = (IAppVisibility)Activator.CreateInstance(t);

            HRESULT hr = _appVisibility.Advise(this, out advisoryId);
            if (hr != HRESULT.S_OK)
                throw new Exception("Could not register for desktop changes:" + hr);
            
            // Set once here; afterwards only the visibility callbacks update it.
            LauncherVisible = GetLauncherVisible() || GetAppVisible();
        }

        #endregion Constructors

        #region Methods

        #region public


        /// <summary>
        /// Returns zero, one or two regions to cover; an empty list means nothing should be
        /// blocked.
        /// </summary>
        public virtual System.Collections.Generic.List<Rect> GetBlockerDimensions()
        {
            // Gap kept between a blocking region and the working area, so 20 pixels on the side
            // next to the work area stay uncovered.
            int margin = 20;
            List<Rect> dims = new List<Rect>();
            var properties = GetSnappedProperties();
            if (LauncherVisible == true)
            {
                //case1: modern ui interfering
                Log.WriteFormatted("DesktopDetector", "Launcher is visible");                
                // The launcher or a modern app is visible, so the whole virtual screen is covered.
                dims.Add(new Rect
                {
                    Left = (SystemInformation.VirtualScreen.Left - SystemInformation.WorkingArea.X),
                    Top = SystemInformation.VirtualScreen.Top,
                    Width = SystemInformation.VirtualScreen.Width,
                    Height = SystemInformation.VirtualScreen.Height
                });
            }
            else
            {
                if (!properties.PrimarySnapped)
                {
                    Log.WriteFormatted("DesktopDetector", "Launcher is not visible");                    
                }
                else
                {
                    // Working area is inset on both sides, so both sides are covered.
                    if (properties.MulitregionSnapped == true)
                    {
                        dims.Add(new Rect()
                        {
                            Left = -1 * SystemInformation.WorkingArea.X,
                            Top = SystemInformation.VirtualScreen.Top,
                            Width = SystemInformation.WorkingArea.X - margin,
                            Height = SystemInformation.VirtualScreen.Height
                        });

                        dims.Add(new Rect()
                        {
                            Left = SystemInformation.WorkingArea.Width + margin,
                            Top = SystemInformation.VirtualScreen.Top,
                            Width = SystemInformation.VirtualScreen.Width - SystemInformation.WorkingArea.Width,
                            Height = SystemInformation.VirtualScreen.Height
                        });
                    }
                    else if (properties.PrimarySnappedLocation == "Left" && properties.PrimaryTaskbarOrientation == "Bottom")
                    {
                        Log.WriteFormatted("DesktopDetector", "Left,Bottom");                        
                        dims.Add(new Rect()
                        {
                            Left = -1 * SystemInformation.WorkingArea.X,
                            Top = SystemInformation.VirtualScreen.Top,
                            Width = SystemInformation.WorkingArea.X - margin,
                            Height = SystemInformation.VirtualScreen.Height
                        });
                    }
                    else if (properties.PrimarySnappedLocation == "Right")
                    {
                        Log.WriteFormatted("DesktopDetector", "Right");                        
                        dims.Add(new Rect()
                        {
                            Left = SystemInformation.WorkingArea.Width + margin,
                            Top = SystemInformation.VirtualScreen.Top,
                            Width = SystemInformation.VirtualScreen.Width - SystemInformation.WorkingArea.Width,
                            Height = SystemInformation.VirtualScreen.Height
                        });
                    }
                }
            }
            return dims;
        }

        private bool GetLauncherVisible()
        {
            bool visible;
            _appVisibility.IsLauncherVisible(out visible);
            return visible;
        }

        /// <summary>
        /// True if any monitor reports a visible modern app; a failed query throws rather than
        /// guessing.
        /// </summary>
        private bool GetAppVisible()
        {
            bool vis = false;
            foreach (IntPtr ipMonitor in GetDisplayMonitorIntPtrs())
            {
                MONITOR_APP_VISIBILITY monitorVisibility;
                HRESULT hr = _appVisibility.GetAppVisibilityOnMonitor(ipMonitor, out monitorVisibility);
                if (hr != HRESULT.S_OK)
                    throw new Exception("Hresult was " + hr.ToString());

                vis = vis || monitorVisibility == MONITOR_APP_VISIBILITY.MAV_APP_VISIBLE;
            }
            return vis;
        }

        public Rectangle GetTaskbarRect()
        {
            IntPtr TaskbarHandle = Win32.FindWindow("Shell_TrayWnd", "");
            Rectangle rect = new Rectangle();
            GetWindowRect(TaskbarHandle, ref rect);
            return rect;
        }

        [DllImport("user32.dll")]
        public static extern bool GetWindowRect(IntPtr hWnd, ref Rectangle rect);

        /// <summary>
        /// Reads the taskbar and snap layout from the first screen in Screen.AllScreens and the
        /// taskbar window.
        /// </summary>
        public ModernProperties GetSnappedProperties()
        {
            //currently dependant on assumption primary screen is taskbar screen
            ModernProperties properties = new ModernProperties();
            properties.PrimarySnapped = false;
            properties.PrimarySnappedLocation = "";
            properties.PrimaryTaskbarOrientation = "";
            properties.SecondarySnapped = false;
            properties.SecondarySnappedLocation = "";

            Screen primaryScreen = Screen.AllScreens[0];
            // A shorter working area means a horizontal taskbar; a Y of zero puts it at the
            // bottom.
            if (primaryScreen.Bounds.Height != primaryScreen.WorkingArea.Height && primaryScreen.WorkingArea.Y == 0)
            {
                properties.PrimaryTaskbarOrientation = "Bottom";
            }
            if (primaryScreen.Bounds.Height != primaryScreen.WorkingArea.Height && primaryScreen.WorkingArea.Y != 0)
            {
                properties.PrimaryTaskbarOrientation = "Top";
            }
            if (properties.PrimaryTaskbarOrientation == "Bottom")
            {
                Rectangle lastkownSize = GetTaskbarRect();
                // Snapped unless the working area spans the full width and the taskbar starts at
                // zero with full screen width.
                if (!(primaryScreen.Bounds.Width == primaryScreen.WorkingArea.Width && lastkownSize.X == 0 && lastkownSize.Width == primaryScreen.Bounds.Width))
                {
                    properties.PrimarySnapped = true;
                    if (lastkownSize.X != 0)
                    {
                        properties.PrimarySnappedLocation = "Left";
                    }
                    else
                    {
                        properties.PrimarySnappedLocation = "Right";
                    }
                    // Working area offset from the left and not reaching the right edge means
                    // snapped regions on both sides.
                    if (SystemInformation.WorkingArea.X != 0 && SystemInformation.WorkingArea.X + SystemInformation.WorkingArea.Width != SystemInformation.VirtualScreen.Width)
                    {
                        properties.MulitregionSnapped = true;
                    }
                }

                Log.WriteFormatted("Blocker", string.Format("{0} Screens. WorkingArea {1} x {2}. Bounds {3} x {4}. Taskbar(dpi scaled) {5} x {6}", Screen.AllScreens.Length, primaryScreen.WorkingArea.Width, primaryScreen.WorkingArea.Height, primaryScreen.Bounds.Width, primaryScreen.Bounds.Height, lastkownSize.Width, lastkownSize.Height));
            }
            else if (primaryScreen.Bounds.Width != primaryScreen.WorkingArea.Width)
            {
                properties.PrimaryTaskbarOrientation = "Vertical";
            }
            return properties;
        }

        private bool monitor_iterator_callback(IntPtr hMonitor, IntPtr hdcMonitor, ref Win32.PinvokeDefinedRect rect, IntPtr dwData)
        {
            // Called once per monitor by EnumDisplayMonitors; returning true continues the
            // enumeration.
            myList.Add(hMonitor);
            return true;
        }
        /// <summary>
        /// Filled fresh on each GetDisplayMonitorIntPtrs call; concurrent calls would share it.
        /// </summary>
        private List<IntPtr> myList;
        private IEnumerable<IntPtr> GetDisplayMonitorIntPtrs()
        {
            myList = new List<IntPtr>();
            Win32.EnumDisplayMonitors(
                System.IntPtr.Zero,
                    System.IntPtr.Zero,
                    new Win32.MonitorEnumDelegate(monitor_iterator_callback),
                    System.IntPtr.Zero);

            return myList;
        }
        #endregion Public Methods


        #region IAppVisibilityEvents Members

        void IAppVisibilityEvents.AppVisibilityOnMonitorChanged(IntPtr hMonitor, MONITOR_APP_VISIBILITY previousMode, MONITOR_APP_VISIBILITY currentMode)
        {
            // The new mode alone can report visible before the full query is rechecked.
            bool moved = currentMode == MONITOR_APP_VISIBILITY.MAV_APP_VISIBLE;
            LauncherVisible = moved || GetLauncherVisible() || GetAppVisible();
            if (DesktopChanged != null)
                DesktopChanged(this, null);
        }

        void IAppVisibilityEvents.LauncherVisibilityChange(bool currentVisibleState)
        {
            LauncherVisible = currentVisibleState || GetAppVisible();
            if (DesktopChanged != null)
                DesktopChanged(this, null);
        }

        #endregion

        #region IDisposable Members

        public void Dispose()
        {
            // Throws on failure, so callers disposing during shutdown see the exception.
            HRESULT hr = _appVisibility.Unadvise(advisoryId);
            if (hr != HRESULT.S_OK)
                throw new Exception("Could not unregister for desktop changes:" + hr);
        }

        #endregion

        #endregion Methods

        #region Events

        public virtual event DesktopChangedHandler DesktopChanged;

        void SystemEvents_UserPreferenceChanged(object sender, UserPreferenceChangedEventArgs e)
        {
            if (DesktopChanged != null)
                DesktopChanged(this, null);
        }

        void SystemEvents_DisplaySettingsChanged(object sender, EventArgs e)
        {
            if (DesktopChanged != null)
                DesktopChanged(this, null);
        }


        #endregion EVENTS
    }
}
