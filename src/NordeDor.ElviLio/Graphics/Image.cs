/*
 * Represents a picture by its GUID, with the bytes kept in a per-GUID cache file under the TEMP
 * folder rather than in memory. Each constructor loads imgPath, re-encodes it, and picks the ID.
 * When online, it also checks the server and uploads the bytes if they are missing. It then writes
 * the cache file and drops the bytes with CleanMe. FilePath and IsCached depend only on imgID, so
 * the ID must be final before Cache runs. The fetch methods fill a missing cache file from the
 * server.
 */
using System;                   
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Xml.Serialization;
using System.Text.RegularExpressions;
using NordeDor.Common;
using NordeDor.ElviLio.Properties;

namespace NordeDor.ElviLio.Graphics
{                                       
    /// <summary>                    
    /// Summary description for Image. 
    /// </summary>                   
    [XmlRoot(ElementName = "IMG")]    
    public class Image : GraphicsObject                              
    {                                                                
        #region Member variables                                     
        /// <summary>
        /// Status of the last constructor or fetch step, exposed through RetCode; the constructors
        /// treat 0 as success.
        /// </summary>
        private int m_RetCode;
        private Guid imgID;                
        /// <summary>
        /// Encoded picture bytes, held only briefly: the constructors and fetch methods call
        /// CleanMe once the bytes are on disk.
        /// </summary>
        private byte[] imageData;                              
        /// <summary>
        /// Set only on the online constructor path, from GetCheckSum over imageData, and sent with
        /// the server lookup and upload.
        /// </summary>
        private int checkSum;
        private string m_slideText;
        /// <summary>
        /// Set by SessionFetchImage after its single server request, so later calls do not ask
        /// again, even if that request failed.
        /// </summary>
        private bool m_HasCheckedServerForImg;
        private bool m_NeedsConverted;
        /// <summary>
        /// Built once from the TEMP environment variable; every cache file is this folder plus the
        /// image GUID, with no extension.
        /// </summary>
        private static string m_ImgLocation = Environment.GetEnvironmentVariable("TEMP") + "\\NordeDor\\img30\\";

        [XmlElement("SLIDETXT")]           
        public string slideText
        {               
            get { return m_slideText; }
            set { m_slideText = value; }
        } 

        public int RetCode
        {
            get{return m_RetCode;}
        }   
        #endregion       
                         
        #region Property used in .NET XML Serialization
	                    
        [XmlAttribute(AttributeName="ID")]
        public Guid ImageID
        {
            get { return imgID; }
            set { imgID = value; }
        }

        /// <summary>
        /// -1 marks a size not given; the constructors overwrite both values with their Width and
        /// Height arguments.
        /// </summary>
        private int m_Width = -1;
        private int m_Height = -1;

        [XmlElement(ElementName="DATA")]
        public byte[] Data 
	    {
            get { return imageData; }
		    set { imageData = value; }
        }

        [XmlAttribute(AttributeName = "WID")]
        public int Width
        {
            get { return m_Width; }
            set { m_Width = value; }
        }

        [XmlAttribute(AttributeName = "HEI")]
        public int Height
        {
            get { return m_Height; }
            set { m_Height = value; }
        }
        #endregion

        [XmlIgnore]
        public Bitmap theBitMap
        {
            // Each read decodes the cache file again and returns a new Bitmap, or null when the
            // file does not exist; the caller owns the result and should dispose it.
            get { return SetImage(); }
        }

        [XmlIgnore]
        public bool NeedsConverted
        {
            get { return m_NeedsConverted; }
            set { m_NeedsConverted = value; }
        }

        /// <summary>
        /// Constructors
        /// </summary>
        public Image() : base()
        {
            MyType = NordeDorType.Image;
            m_IsColor = false;
            m_IsThick = false;
        }

        /// <summary>
        /// Builds the image from a file and records any failure in m_RetCode instead of throwing.
        /// UType is passed by ref but only read. If the file cannot be loaded, nothing is cached
        /// and imgID is left unset.
        /// </summary>
        [Obsolete]
        public Image(ref byte UType, ref DPoint Loc, string imgPath, int Width, int Height, int parentWidth, int parentHeight, Guid uniqueID, int DPI) : base(UType, Loc, parentWidth, parentHeight, uniqueID, DPI)
        {
            MyType = NordeDorType.Image;
            m_IsColor = false;
            m_IsThick = false;

            m_UserType = UType;
            m_RetCode = 0;

            m_Width = Width;
            m_Height = Height;

            //image stuff
            if (ServerConnection.Online)
            {
                bool imgExists = false;
                Bitmap ImgBmp = null;
                try
                {
                    ImgBmp = new Bitmap(imgPath);
                }
                catch
                {
                    // Any exception from the Bitmap constructor, whether a missing file or an
                    // unreadable format, is reported as FILE_NOT_FOUND and logged below.
                    m_RetCode = Errors.FILE_NOT_FOUND;
                }
                if (m_RetCode == 0)
                {
                    // Re-encodes the bitmap in its source format; the checksum and the upload both
                    // use these bytes, not the raw file contents.
                    imageData = GetDataImage(ImgBmp);
                    this.checkSum = Image.GetCheckSum(imageData);

                    // Accepts a file name of 8-4-4-4-12 letters or digits, so a file named after
                    // an image GUID keeps that GUID as its ID.
                    const string GUID_PATTERN = @"^[a-zA-Z0-9]{8}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{12}$";
                    string uniqueIDFromDlg = TrimFileName(imgPath);
                    if (Regex.IsMatch(uniqueIDFromDlg, GUID_PATTERN))
                    {//provided GUID
                        imgID = new Guid(uniqueIDFromDlg);
                        // Known GUID: the server is asked by ID, and the bytes are uploaded only
                        // when the check succeeds and reports the image missing. A failed check
                        // leaves its code in m_RetCode and skips the upload.
                        m_RetCode = ServerConnection.srv.DoesImageExist(ServerConnection.NodeID, imgID, ref imgExists);
                        if (m_RetCode == 0 && !imgExists)
                        {
                            m_RetCode = ServerConnection.srv.SaveImage(ServerConnection.NodeID, imageData, checkSum, ImgBmp.Height, ImgBmp.Width, imgID);
                        }
                    }
                    else
                    {
                        // Other names: the server is searched by checksum, height, width and byte
                        // length, and imgID is whatever the lookup writes back through ref. The
                        // upload uses that ID when the server reports no match.
                        m_RetCode = ServerConnection.srv.DoesImageExist(ServerConnection.NodeID, this.checkSum, ImgBmp.Height, ImgBmp.Width, imageData.Length, ref imgID, ref imgExists);
                        if (m_RetCode == 0)
                        {
                            if (!imgExists)
                            {
                                m_RetCode = ServerConnection.srv.SaveImage(ServerConnection.NodeID, imageData, checkSum, ImgBmp.Height, ImgBmp.Width, imgID);
                            }
                        }
                        else
                        {
                            // If the lookup fails, a fresh local GUID still names the cache file,
                            // but nothing is uploaded and m_RetCode keeps the lookup error.
                            imgID = System.Guid.NewGuid();
                        }
                    }
                    // Disposed only after the server calls, because they read ImgBmp.Height and
                    // Width.
                    ImgBmp.Dispose();
                    // Caching runs whatever the server result, so the picture stays available
                    // locally; CleanMe then drops the bytes from memory.
                    Cache(imageData);
                    CleanMe();
                }
                else
                    Log.WriteError(m_RetCode.ToString());
            }
            else
            {
                Bitmap ImgBmp = null;
                try
                {
                    ImgBmp = new Bitmap(imgPath);
                }
                catch
                {
                    m_RetCode = Errors.FILE_NOT_FOUND;
                }
                if (m_RetCode == 0)
                {
                    imageData = GetDataImage(ImgBmp);
                    // Offline, the bitmap is disposed right after encoding because no server call
                    // needs its size. The ID comes from the file name or a new GUID, and no
                    // checksum is computed.
                    ImgBmp.Dispose();
                    const string GUID_PATTERN = @"^[a-zA-Z0-9]{8}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{12}$";
                    string uniqueIDFromDlg = TrimFileName(imgPath);
                    if (Regex.IsMatch(uniqueIDFromDlg, GUID_PATTERN))
                    {//provided GUID
                        imgID = new System.Guid(uniqueIDFromDlg);
                    }
                    else
                    {
                        imgID = System.Guid.NewGuid();
                    }
                    Cache(imageData);
                    CleanMe();
                }
                else
                    Log.WriteError(m_RetCode.ToString());
            }
        }

        /// <summary>
        /// Same steps as the constructor above; the only addition is keeping sText as the slide
        /// text.
        /// </summary>
        [Obsolete]
        public Image(ref byte UType, ref DPoint Loc, string imgPath, int Width, int Height, int parentWidth, int parentHeight, Guid uniqueID, int DPI, string sText) : base(UType, Loc, parentWidth, parentHeight, uniqueID, DPI)
        {
            m_slideText = sText;
            MyType = NordeDorType.Image;
            m_IsColor = false;
            m_IsThick = false;

            m_UserType = UType;
            m_RetCode = 0;

            m_Width = Width;
            m_Height = Height;

            //image stuff   
            if (ServerConnection.Online)
            {
                bool imgExists = false;
                Bitmap ImgBmp = null;
                try
                {
                    ImgBmp = new Bitmap(imgPath);
                }
                catch
                {
                    m_RetCode = Errors.FILE_NOT_FOUND;
                }
                if (m_RetCode == 0)
                {
                    imageData = GetDataImage(ImgBmp);
                    this.checkSum = Image.GetCheckSum(imageData);

                    const string GUID_PATTERN = @"^[a-zA-Z0-9]{8}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{12}$";
                    string uniqueIDFromDlg = TrimFileName(imgPath);
                    if (Regex.IsMatch(uniqueIDFromDlg, GUID_PATTERN))
                    {//provided GUID
                        imgID = new Guid(uniqueIDFromDlg);
                        m_RetCode = ServerConnection.srv.DoesImageExist(ServerConnection.NodeID, imgID, ref imgExists);
                        if (m_RetCode == 0 && !imgExists)
                        {
                            m_RetCode = ServerConnection.srv.SaveImage(ServerConnection.NodeID, imageData, checkSum, ImgBmp.Height, ImgBmp.Width, imgID);
                        }
                    }
                    else
                    {
                        m_RetCode = ServerConnection.srv.DoesImageExist(ServerConnection.NodeID, this.checkSum, ImgBmp.Height, ImgBmp.Width, imageData.Length, ref imgID, ref imgExists);
                        if (m_RetCode == 0)
                        {
                            if (!imgExists)
                            {
                                m_RetCode = ServerConnection.srv.SaveImage(ServerConnection.NodeID, imageData, checkSum, ImgBmp.Height, ImgBmp.Width, imgID);
                            }
                        }
                        else
                        {
                            imgID = System.Guid.NewGuid();
                        }
                    }
                    ImgBmp.Dispose();
                    Cache(imageData);
                    CleanMe();
                }
                else
                    Log.WriteError(m_RetCode.ToString());
            }
            else
            {
                Bitmap ImgBmp = null;
                try
                {
                    ImgBmp = new Bitmap(imgPath);
                }
                catch
                {
                    m_RetCode = Errors.FILE_NOT_FOUND;
                }
                if (m_RetCode == 0)
                {
                    imageData = GetDataImage(ImgBmp);
                    ImgBmp.Dispose();
                    const string GUID_PATTERN = @"^[a-zA-Z0-9]{8}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{12}$";
                    string uniqueIDFromDlg = TrimFileName(imgPath);
                    if (Regex.IsMatch(uniqueIDFromDlg, GUID_PATTERN))
                    {//provided GUID
                        imgID = new System.Guid(uniqueIDFromDlg);
                    }
                    else
                    {
                        imgID = System.Guid.NewGuid();
                    }
                    Cache(imageData);
                    CleanMe();
                }
                else
                    Log.WriteError(m_RetCode.ToString());
            }
        }

        /// <summary>
        /// Same steps as the first constructor, but with an int user type and a float DPI. The
        /// online branch loads through GetBitmap, and the offline branch still loads the file
        /// directly.
        /// </summary>
        public Image(Guid uniqueID, int UType, int parentWidth, int parentHeight, DPoint Loc, string imgPath, int Width, int Height, float DPI)
            : base(uniqueID, UType, Loc, parentWidth, parentHeight, DPI)
        {
            MyType = NordeDorType.Image;
            m_IsColor = false;
            m_IsThick = false;

            m_UserType = UType;
            m_RetCode = 0;

            m_Width = Width;
            m_Height = Height;

            //image stuff
            if (ServerConnection.Online)
            {
                bool imgExists = false;
                Bitmap imgBmp = null;
                m_RetCode = GetBitmap(imgPath, out imgBmp);
                if (m_RetCode == 0)
                {
                    imageData = GetDataImage(imgBmp);
                    this.checkSum = Image.GetCheckSum(imageData);

                    const string GUID_PATTERN = @"^[a-zA-Z0-9]{8}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{12}$";
                    string uniqueIDFromDlg = TrimFileName(imgPath);
                    if (Regex.IsMatch(uniqueIDFromDlg, GUID_PATTERN))
                    {//provided GUID
                        imgID = new Guid(uniqueIDFromDlg);
                        m_RetCode = ServerConnection.srv.DoesImageExist(ServerConnection.NodeID, imgID, ref imgExists);
                        if (m_RetCode == 0 && !imgExists)
                        {
                            m_RetCode = ServerConnection.srv.SaveImage(ServerConnection.NodeID, imageData, checkSum, imgBmp.Height, imgBmp.Width, imgID);
                        }
                    }
                    else
                    {
                        m_RetCode = ServerConnection.srv.DoesImageExist(ServerConnection.NodeID, this.checkSum, imgBmp.Height, imgBmp.Width, imageData.Length, ref imgID, ref imgExists);
                        if (m_RetCode == 0)
                        {
                            if (!imgExists)
                            {
                                m_RetCode = ServerConnection.srv.SaveImage(ServerConnection.NodeID, imageData, checkSum, imgBmp.Height, imgBmp.Width, imgID);
                            }
                        }
                        else
                        {
                            imgID = System.Guid.NewGuid();
                        }
                    }
                    imgBmp.Dispose();
                    Cache(imageData);
                    CleanMe();
                }
                else
                    Log.WriteError(m_RetCode.ToString());
            }
            else
            {
                Bitmap imgBmp = null;
                try
                {
                    imgBmp = new Bitmap(imgPath);
                }
                catch
                {
                    m_RetCode = Errors.FILE_NOT_FOUND;
                }
                if (m_RetCode == 0)
                {
                    imageData = GetDataImage(imgBmp);
                    imgBmp.Dispose();
                    const string GUID_PATTERN = @"^[a-zA-Z0-9]{8}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{12}$";
                    string uniqueIDFromDlg = TrimFileName(imgPath);
                    if (Regex.IsMatch(uniqueIDFromDlg, GUID_PATTERN))
                    {//provided GUID
                        imgID = new System.Guid(uniqueIDFromDlg);
                    }
                    else
                    {
                        imgID = System.Guid.NewGuid();
                    }
                    Cache(imageData);
                    CleanMe();
                }
                else
                    Log.WriteError(m_RetCode.ToString());
            }
        }

        /// <summary>
        /// Uploads an already cached image: it reads the cache file for imgID, re-encodes it, and
        /// sends it only if the server reports that ID missing. It returns
        /// IMG_SERVER_FILE_NOT_FOUND when there is no cache file, the load or server code on
        /// failure, and IMG_SAVE_TO_SERVER_FAIL after logging an exception. The finally block
        /// disposes the bitmap on every path, including the early returns.
        /// </summary>
        public static int SaveToServer(Guid imgID)
        {
            int rc = 0;
            Bitmap bitmap = null;
            byte[] byData = null;

            try
            {
                string sFile = Image.m_ImgLocation + imgID.ToString();
                if (!File.Exists(sFile))
                    return Errors.IMG_SERVER_FILE_NOT_FOUND;

                rc = GetBitmap(sFile, out bitmap);
                if (rc != 0)
                    return rc;
                byData = GetDataImage(bitmap);
                // The checksum is recomputed from the re-encoded bytes, the same way the
                // constructors compute it.
                int iChecksum = GetCheckSum(byData);

                bool bImageExists = false;
                rc = ServerConnection.srv.DoesImageExist(ServerConnection.NodeID, imgID, ref bImageExists);
                if (rc == 0 && !bImageExists)
                {//image missing and needs to be saved on server
                    rc = ServerConnection.srv.SaveImage(ServerConnection.NodeID, byData, iChecksum, bitmap.Height, bitmap.Width, imgID);
                }

                return rc;
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                return Errors.IMG_SAVE_TO_SERVER_FAIL;
            }
            finally
            {
                if (bitmap != null)
                {
                    bitmap.Dispose();
                    bitmap = null;
                }
                byData = null;
            }
        }

        /// <summary>
        /// Turns load failures into a return code: 0 with imgBmp set, or FILE_NOT_FOUND with imgBmp
        /// null for any exception.
        /// </summary>
        private static int GetBitmap(string imgPath, out Bitmap imgBmp)
        {
            imgBmp = null;
            try
            {
                imgBmp = new Bitmap(imgPath);
            }
            catch
            {
                return Errors.FILE_NOT_FOUND;
            }
            return 0;
        }

        /// <summary>
        /// Same steps as the first constructor, also keeping sText as the slide text. Loc comes
        /// before the parent size here, unlike the other int-type constructor, and both branches
        /// load the file directly.
        /// </summary>
        public Image(Guid uniqueID, int UType, DPoint Loc, int parentWidth, int parentHeight, string imgPath, int Width, int Height, string sText, float DPI)
            : base(uniqueID, UType, Loc, parentWidth, parentHeight, DPI)
        {
            m_slideText = sText;
            MyType = NordeDorType.Image;
            m_IsColor = false;
            m_IsThick = false;

            m_UserType = UType;
            m_RetCode = 0;

            m_Width = Width;
            m_Height = Height;

            //image stuff   
            if (ServerConnection.Online)
            {
                bool imgExists = false;
                Bitmap ImgBmp = null;
                try
                {
                    ImgBmp = new Bitmap(imgPath);
                }
                catch
                {
                    m_RetCode = Errors.FILE_NOT_FOUND;
                }
                if (m_RetCode == 0)
                {
                    imageData = GetDataImage(ImgBmp);
                    this.checkSum = Image.GetCheckSum(imageData);

                    const string GUID_PATTERN = @"^[a-zA-Z0-9]{8}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{12}$";
                    string uniqueIDFromDlg = TrimFileName(imgPath);
                    if (Regex.IsMatch(uniqueIDFromDlg, GUID_PATTERN))
                    {//provided GUID
                        imgID = new Guid(uniqueIDFromDlg);
                        m_RetCode = ServerConnection.srv.DoesImageExist(ServerConnection.NodeID, imgID, ref imgExists);
                        if (m_RetCode == 0 && !imgExists)
                        {
                            m_RetCode = ServerConnection.srv.SaveImage(ServerConnection.NodeID, imageData, checkSum, ImgBmp.Height, ImgBmp.Width, imgID);
                        }
                    }
                    else
                    {
                        m_RetCode = ServerConnection.srv.DoesImageExist(ServerConnection.NodeID, this.checkSum, ImgBmp.Height, ImgBmp.Width, imageData.Length, ref imgID, ref imgExists);
                        if (m_RetCode == 0)
                        {
                            if (!imgExists)
                            {
                                m_RetCode = ServerConnection.srv.SaveImage(ServerConnection.NodeID, imageData, checkSum, ImgBmp.Height, ImgBmp.Width, imgID);
                            }
                        }
                        else
                        {
                            imgID = System.Guid.NewGuid();
                        }
                    }
                    ImgBmp.Dispose();
                    Cache(imageData);
                    CleanMe();
                }
                else
                    Log.WriteError(m_RetCode.ToString());
            }
            else
            {
                Bitmap ImgBmp = null;
                try
                {
                    ImgBmp = new Bitmap(imgPath);
                }
                catch
                {
                    m_RetCode = Errors.FILE_NOT_FOUND;
                }
                if (m_RetCode == 0)
                {
                    imageData = GetDataImage(ImgBmp);
                    ImgBmp.Dispose();
                    const string GUID_PATTERN = @"^[a-zA-Z0-9]{8}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{12}$";
                    string uniqueIDFromDlg = TrimFileName(imgPath);
                    if (Regex.IsMatch(uniqueIDFromDlg, GUID_PATTERN))
                    {//provided GUID
                        imgID = new System.Guid(uniqueIDFromDlg);
                    }
                    else
                    {
                        imgID = System.Guid.NewGuid();
                    }
                    Cache(imageData);
                    CleanMe();
                }
                else
                    Log.WriteError(m_RetCode.ToString());
            }
        }

        
    	
        #region Picture Functions
        /// <summary>
        /// return the byte array that contains the bitmap
        /// </summary>
        /// <param name="img">pass the bitmap to convert</param>
        /// <returns>the byte array containing the image</returns>
        private static byte[] GetDataImage(Bitmap img)
        {
            byte[] imgData;
            using (MemoryStream ms = new MemoryStream())
            {
                // Save leaves the stream position at the end, so Position is reset to 0 before the
                // whole stream is read into an array of its exact length.
                img.Save(ms, img.RawFormat);
                imgData = new byte[ms.Length];
                ms.Position = 0;
                ms.Read(imgData, 0, Convert.ToInt32(ms.Length));
            }
            return imgData;
        }

        private Bitmap SetImage()
        {
            Bitmap ret = null;

            if (IsCached)
            {
                // The file is opened with FileShare.ReadWrite, so this read does not block other
                // handles on the same cache file.
                using (FileStream fs = new FileStream(m_ImgLocation + imgID.ToString(), FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                {
                    // The file is read into memory, and the Bitmap keeps its own memory stream, so
                    // the file stream can be closed right after.
                    byte[] buf = new byte[fs.Length];
                    int n = 0;
                    // Loops because one Read may return fewer bytes than asked. A zero return
                    // stops early, and the bitmap is built from the n bytes actually read.
                    while (n < buf.Length)
                    {
                        int r = fs.Read(buf, n, buf.Length - n);
                        if (r <= 0)
                            break;
                        n += r;
                    }
                    ret = new Bitmap(new MemoryStream(buf, 0, n));
                }
            }

            return ret;
        }
        #endregion
        #region Clean Memory
        public void CleanMe()
        {
            // Drops only the in-memory bytes; the cache file and imgID stay, so theBitMap still
            // works.
            imageData = null;
        }
        #endregion
        #region Fetch Image

        /// <summary>
        /// Asks the session for the image at most once per object, and only when it is not cached,
        /// has no bytes in memory and the server is online. Otherwise it returns SUCCESS without a
        /// request. The object o is passed straight to ses.GetImage, and CleanMe runs either way.
        /// </summary>
        public int SessionFetchImage(NordeDor.ElviLio.Client.SessionClass ses, object o)
        {
            m_RetCode = Errors.SUCCESS;
            if (!IsCached && imageData == null && ServerConnection.Online && !m_HasCheckedServerForImg)
            {//if the image is not cached, needed in memory, connected to server, and hasn't checked the server for this img
                imageData = null;
                m_RetCode = ses.GetImage(ServerConnection.NodeID, o);
                m_HasCheckedServerForImg = true;
            }
            CleanMe();
            return m_RetCode;
        }

        public int SessionFetchImage(NordeDor.ElviLio.Client.SessionClass ses)
        {
            // Passes this image itself as the object for the session request.
            return SessionFetchImage(ses, this);
        }
        /// <summary>
        /// Blocking fetch into the cache file. It returns SUCCESS without a request when the file
        /// exists or there is no server connection object.
        /// </summary>
        public int SynchronousFetchImage()
        {
            m_RetCode = Errors.SUCCESS;
            try
            {
                if (!IsCached && ServerConnection.srv != null)
                {//image is not cached, and operation is not cancelling.  get the image
                    do
                    {
                        byte[] b = null;
                        // srv is re-read on every pass, and a null at that point yields
                        // NET_SERVERCONNECTION_DIED instead of a call.
                        m_RetCode = ServerConnection.srv != null ? ServerConnection.srv.GetImage(ServerConnection.NodeID, this.ImageID, ref b) : Errors.NET_SERVERCONNECTION_DIED;

                        // The image is cached only when the call succeeds and actually returns
                        // bytes.
                        if (m_RetCode == 0 && b != null)
                        {//success
                            Cache(b);
                            return m_RetCode;
                        }
                        else if (Errors.IsCommunicationError(m_RetCode))
                        {
                            // Communication errors are logged and shown with Retry and Cancel.
                            // Cancel returns the error; Retry goes round the loop again, because
                            // the while condition still holds for that code.
                            Log.WriteError("Error - SynchronousFetchImage:  Error Getting image from the server.  IMGID: " + this.ImageID.ToString() + " " + m_RetCode);
                            DialogResult result = MessageBox.Show(Errors.getMessage(m_RetCode), Resources.NordeDor, MessageBoxButtons.RetryCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);

                            if (result == DialogResult.Cancel)
                            {
                                return m_RetCode;
                            }
                        }
                        else
                        {//any other error
                            // Any other error code is returned at once, with no retry.
                            return m_RetCode;
                        }
                    } while (Errors.IsCommunicationError(m_RetCode));
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                // Any exception is logged and reported as FILE_NOT_FOUND; the finally block then
                // clears the in-memory bytes on every exit path.
                m_RetCode = Errors.FILE_NOT_FOUND;
            }
            finally
            {
                CleanMe();
            }

            return m_RetCode;
        }
        #endregion

        /// <summary>
        /// Produces the values the server lookup uses for raw bytes: decoded height and width, byte
        /// length and GetCheckSum. The ref values are set only after the Bitmap constructor
        /// succeeds. A decode failure there is outside the try and propagates to the caller.
        /// </summary>
        public static void GetImageProperties(byte[] imgData, ref int checkSum, ref int height, ref int width, ref int size)
        {
            using (MemoryStream ms = new MemoryStream(imgData))
            {
                using (Bitmap bm = new Bitmap(ms))
                {
                    try
                    {
                        height = bm.Height;
                        width = bm.Width;
                        size = imgData.Length;
                        checkSum = Image.GetCheckSum(imgData);
                    }
                    catch (Exception e)
                    {
                        Log.WriteException(e);
                    }
                }
            }
        }

        public void Cache(byte[] imgData)
        {
            // Writes the bytes only if no cache file exists for imgID, so an existing file is
            // never replaced. A failure to open the stream is outside the try and propagates.
            if (!IsCached)
            {
                bool writeFailed = false;
                using (FileStream fs = new FileStream(FilePath, FileMode.Create, FileAccess.Write, FileShare.ReadWrite))
                {
                    try
                    {
                        fs.Write(imgData, 0, imgData.Length);
                        fs.Flush();
                    }
                    catch (Exception e)
                    {
                        writeFailed = true;
                        Log.WriteException(e);
                    }
                    finally
                    {
                        fs.Close();
                    }
                }
                // A failed write deletes the partial file; otherwise IsCached, which only checks
                // that the file exists, would report a broken image as cached. A failed delete is
                // only logged.
                if (writeFailed)
                {
                    try
                    {
                        File.Delete(FilePath);
                    }
                    catch (Exception e)
                    {
                        Log.WriteException(e);
                    }
                }
            }
        }
        [XmlIgnore]
        public string FilePath
        {
            // Depends only on imgID, so setting ImageID points the object at a different cache
            // file.
            get { return m_ImgLocation + imgID.ToString(); }
        }
        [XmlIgnore]
        public bool IsCached
        {
            // Checks existence only, so an empty or partial file still counts as cached.
            get { return System.IO.File.Exists(FilePath); }
        }

        [XmlIgnore]
        public bool HasCheckedServerForImg
        {
            get { return m_HasCheckedServerForImg; }
            set { m_HasCheckedServerForImg = value; }
        }

        public override GraphicsObject Copy()
        {
            // MemberwiseClone would share imageData, so the clone gets its own array with the same
            // bytes. imgID is copied, so both objects use one cache file.
            Image o = (Image)this.MemberwiseClone();
            if(imageData != null)
            {
                byte[] temp = new byte[imageData.Length]; //copy imagedata
                for(int i = 0; i < imageData.Length; i++)
                    temp[i] = imageData[i];
                o.imageData = null;
                o.imageData = new byte[temp.Length];
                for(int i = 0;i < imageData.Length; i++)
                    o.imageData[i] = temp[i];
            }
            return o;
        }
        
        private string TrimFileName(string fileName)
        {
            const string REGEX_PATTERN_TRIMFILE = @"^.*\\";
            string strTrimMatch = Regex.Replace(fileName, REGEX_PATTERN_TRIMFILE, "");
            // Drops everything up to the last backslash, then exactly four characters, as for a
            // dot plus a three-letter extension: "C:\pics\cat.png" gives "cat". A name shorter
            // than four characters makes Remove throw.
            string strWithoutExtension = strTrimMatch.Remove(strTrimMatch.Length - 4, 4);
            return strWithoutExtension;
        }

        private static int GetCheckSum(byte[] ByteSend)
        {
            int m_Checksum = 0;
            // Adds the data as 16-bit words read by BitConverter and skips a final odd byte. The
            // carries above 16 bits are then folded back in twice: words 0xFFFF and 0x0002 sum to
            // 0x10001, the first fold gives 1 + 0x0001 = 2, and the second adds 0.
            for (int i = 0; i < ByteSend.Length - 1; i += 2)
            {
                m_Checksum += Convert.ToInt32(BitConverter.ToUInt16(ByteSend, i));
            }
            m_Checksum = (m_Checksum >> 16) + (m_Checksum & 0xffff);
            m_Checksum += (m_Checksum >> 16);
            return m_Checksum;
        }
        public static bool PasteImage(System.Drawing.Image theImage, ref string path)
        {
            bool retVal = true;

            // Writes a copy of theImage to a new GUID-named file in the same folder as the cache.
            // It returns true with path set to that file; on failure it logs, empties path and
            // returns false.
            string fullPath = Environment.GetEnvironmentVariable("TEMP") + "\\NordeDor\\img30\\" + System.Guid.NewGuid().ToString();
          
            try
            {
                using (Bitmap b = new Bitmap(theImage))
                {
                    b.Save(fullPath);
                    path = fullPath;
                }
            }
            catch (Exception ex)
            {
                string exMsg = ex.Message;
                path = string.Empty;
                retVal = false;
                Log.WriteException(ex);
            }

            return retVal;
        }
    } 
}
