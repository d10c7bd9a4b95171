using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;
using NordeDor.Common;
using NordeDor.ElviLio.Enums;
using NordeDor.ElviLio.Graphics;
using System.Windows.Media;

namespace NordeDor.ElviLio.Controls
{
    public partial class NordeDorImage : Border, INordeDorControl, IAnimatable
    {
        private Guid m_uniqueID;
        private ObjectUserType m_UserType;
        private string m_filePath;
        private bool b_removable = true;
        private bool b_selectable = true;
        /// <summary>
        /// Starts at -1, which is before the first list position.
        /// </summary>
        private int i_animationIndex = -1;
        private List<Animation> m_AnimationList = new List<Animation>();

        private bool b_broken;

        public NordeDorImage()
        {
            try
            {
                InitializeComponent();
                SizeChanged += NordeDorImage_SizeChanged;
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        public NordeDorImage(Guid UID, ObjectUserType uType, string path)
            : this()
        {
            // Errors are logged rather than thrown, so construction always returns an instance.
            try
            {
                m_uniqueID = UID;
                m_UserType = uType;
                Load(path);
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        public void Load(string path)
        {
            // A null or empty path returns before any bitmap is built, so size and FilePath are
            // left as they were.
            if (path == null || path.Length == 0)
            {
                m_Image.Source = null;
                return;
            }

            b_broken = !File.Exists(path);

            try
            {
                BitmapImage image = new BitmapImage();
                image.BeginInit();
                if (b_broken)
                {
                    image.UriSource = new Uri("pack://application:,,,/WPFInboxes;component/resources/ImgPlaceHolder.png", UriKind.Absolute);
                    this.BorderBrush = new SolidColorBrush(Colors.Black);
                    this.BorderBrush.Freeze();
                    this.BorderThickness = new Thickness(1.0, 1.0, 1.0, 1.0);
                    // The placeholder is drawn at its own size inside a one-unit black border
                    // instead of being stretched.
                    m_Image.Stretch = System.Windows.Media.Stretch.None;
                }
                else
                {
                    // UriKind.Absolute needs a rooted path; a relative one throws, and the catch
                    // below logs it.
                    image.UriSource = new Uri(path, UriKind.Absolute);
                    this.BorderThickness = new Thickness();
                    m_Image.Stretch = System.Windows.Media.Stretch.Fill;
                }
                // OnLoad decodes the whole file during EndInit, so the file is not kept open
                // afterwards and can be moved or replaced.
                image.CacheOption = BitmapCacheOption.OnLoad;
                image.EndInit();

                if (image.CanFreeze)
                    image.Freeze();

                // The control takes the bitmap's pixel size, so an 800x600 file gives Width 800
                // and Height 600, whatever DPI the file records.
                Height = image.PixelHeight;
                Width = image.PixelWidth;
                // The requested path is kept even when the placeholder is shown, so FilePath and
                // imgPath report the missing file.
                m_filePath = path;
                m_Image.Source = image;
            }
            catch (Exception e)
            {
                // Failures are only logged, and size, path and source keep their earlier values.
                // Border and Stretch may already have changed.
                Log.WriteException(e);
            }
        }

        public System.Windows.Media.ImageSource Source
        {
            get
            {
                return m_Image.Source;
            }
            set
            {
                m_Image.Source = value;
            }
        }

        public string imgPath 
        { 
            get 
            {
                return m_filePath;
            } 
        }

        public bool IsBroken
        {
            get
            {
                return b_broken;
            }
        }

        public event EventHandler DySizeChanged;
        void NordeDorImage_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (DySizeChanged != null)
                DySizeChanged (this, new DySizeChangedEventArgs (e.NewSize));
        }

        #region _INordeDorControl methods_

        /// <summary>
        /// Gets the file path of the image
        /// </summary>
        public string FilePath
        {
            get { return this.m_filePath; }
        }

        public Guid UniqueID
        {
            get { return m_uniqueID; }
            set { m_uniqueID = value; }
        }

        /// <summary>
        /// Gets or sets the user type of the object.
        /// </summary>
        public ObjectUserType UserType
        {
            get { return this.m_UserType; }
            set { this.m_UserType = value; }
        }

        public bool Removable
        {
            get { return b_removable; }
            set { b_removable = value; }
        }

        public bool Selectable
        {
            get { return b_selectable; }
            set { b_selectable = value; }
        }

        public void CleanUpForDisposal()
        {
        }

        #endregion

        public bool HasAnimation
        {
            get
            {
                return (AnimationList.Count > 0);
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public List<Animation> AnimationList
        {
            get { return m_AnimationList; }
            set { m_AnimationList = value; }
        }

        public int AnimationIndex
        {
            get { return i_animationIndex; }
            set { i_animationIndex = value; }
        }
    }
}
