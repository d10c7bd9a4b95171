/*
 * Holds a rich-text box's RTF, optional XAML, caption, size and version for storage as XML. It
 * also provides static helpers. stripTabs loads RTF into a WinForms RichTextBox and replaces each
 * run of tab characters with enough spaces to reach the same on-screen x position, then returns
 * the control's regenerated RTF. ProcessImages makes sure each listed image exists as a file under
 * the TEMP folder, fetching missing ones from the server and asking the user to retry on
 * communication errors. Cache writes those files.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using NordeDor.ElviLio;
using NordeDor.Common;
using System.IO;
using System.IO.Compression;
using System.Security.Cryptography;
using System.Xml;
using System.Xml.Serialization;
using System.Windows.Forms;


namespace NordeDor.ElviLio.Graphics
{
    [XmlRoot(ElementName = "RichText")]
    public class RichText : GraphicsObject
    {
        #region Members
        /// <summary>
        /// Single store for both Xaml and XamlCompressedBase64. It starts empty rather than null,
        /// so XamlSpecified is false until XAML is assigned.
        /// </summary>
        private string s_XAML = string.Empty;
        private String myCaption;
        private String myRTF;
        private int _Width;
        private int _Height;
        /// <summary>
        /// Stays null unless the newest constructor sets it; XmlSerializer omits a null attribute,
        /// so older objects carry no VRSN.
        /// </summary>
        private String m_Version = null;
        private bool _HasAnimation = false;

        #endregion
        #region Properties
        /// <summary>
        /// Contents of the Richtext object when created for display on the Board.
        /// </summary>
        [XmlElement(ElementName = "DATA")]
        public String theCaption
        {
            get { return myCaption; }
            set { myCaption = value; }
        }

        #region InkML RichText Functions/Properties

        /// <summary>
        /// The same field as RTF, but unserialized and without trimming, so it may still end in the
        /// '\0' that RTF drops.
        /// </summary>
        [XmlIgnore]
        public string theRichText
        {
            get { return myRTF; }
            set { myRTF = value; }
        }
        [XmlElement(ElementName = "RTF")]
        public string RTF
        {
            get
            {
                // Only one trailing '\0' is removed: "{\rtf1 x}\0" reads as "{\rtf1 x}", while a
                // string ending in two nulls keeps one. The stored field is never changed by this
                // getter.
                if (!string.IsNullOrEmpty(myRTF)) //Fix bug where rtfs were one character shy of lexing...
                {
                    if (myRTF[myRTF.Length - 1].Equals('\0')) //This is to remove it only if an extra character is there..
                    {
                        return myRTF.Substring(0, myRTF.Length - 1);
                    }
                }
                return myRTF;
            }
            set
            {
                myRTF = value;
            }
        }
        [XmlIgnore]
        public String Xaml
        {
            get { return s_XAML; }
            set { s_XAML = value; }
        }
        [XmlIgnore]
        public bool XamlSpecified
        {
            
            get {
                return !string.IsNullOrEmpty(s_XAML);
            }

        }
        /// <summary>
        /// Reads and writes s_XAML unchanged; no compression or encoding happens in this property.
        /// </summary>
        [XmlElement(ElementName = "XAML")]
        public string XamlCompressedBase64
        {
            get { return s_XAML; }
            set
            {
                s_XAML = value;
            }
        }
        #endregion
        [XmlElement(ElementName = "WID")]
        public int Width
        {
            get { return _Width; }
            set { _Width = value; }
        }
        [XmlElement(ElementName = "HEI")]
        public int Height
        {
            get { return _Height; }
            set { _Height = value; }
        }
        /// <summary>
        /// Its getter returns null, so XmlSerializer never writes BPRI. Reading an old BPRI element
        /// sets the base privacy flag through bool.Parse, which throws on any text other than true
        /// or false.
        /// </summary>
        [XmlElement(ElementName = "BPRI")]
        [Obsolete]
        public string ConvertSerIsPrivate
        {
            get { return null; }
            set { this.m_isPrivate = bool.Parse(value); }
        }
        [XmlAttribute(AttributeName = "VRSN")]
        public String Version 
        {
            get { return m_Version; }
            set { m_Version = value; }
        }
        /// <summary>
        /// Not serialized, so it is false again after a save and reload.
        /// </summary>
        [XmlIgnore]
        public bool HasAnimation
        {
            get { return _HasAnimation; }
            set { _HasAnimation = value; }
        }

        #endregion
        #region Constructors

        /// <summary>
        /// Used by XmlSerializer. It clears the colour and thickness flags, since rich text carries
        /// its own formatting.
        /// </summary>
        public RichText()
        {
            m_IsColor = false;
            m_IsThick = false;
            MyType = NordeDorType.RichText;
        }
        [Obsolete]
        public RichText (byte uType, DPoint sPoint, string myRTF, int myHeight, int myWidth)
            : base((int)uType, sPoint)
        {
            m_IsColor = false;
            m_IsThick = false;
            this.myRTF = myRTF;
            MyType = NordeDorType.RichText;
            _Height = myHeight;
            _Width = myWidth;
        }
        [Obsolete]
        public RichText(byte uType, DPoint sPoint, string myRTF, int myHeight, int myWidth, int parentWidth, int parentHeight, Guid uniqueID, int DPI)
            : base(uType, sPoint, parentWidth, parentHeight, uniqueID, DPI)
        {

            m_IsColor = false;
            m_IsThick = false;
            this.myRTF = myRTF;
            MyType = NordeDorType.RichText;
            _Height = myHeight;
            _Width = myWidth;
        }
        /// <summary>
        /// Of the constructors shown, only this one stores sPoint in m_StartPoint itself, because
        /// its base call takes no point, and only it stamps Version with the running application's
        /// version.
        /// </summary>
        public RichText(Guid uniqueID, int uType, float DPI, DPoint sPoint, int parentWidth, int parentHeight,
            int myWidth, int myHeight, string myRTF, bool isPriv)
            : base(uniqueID, uType, parentWidth, parentHeight, isPriv, DPI)
        {
            m_IsColor = false;
            m_IsThick = false;
            this.myRTF = myRTF;
            MyType = NordeDorType.RichText;
            _Height = myHeight;
            _Width = myWidth;
            m_StartPoint = sPoint;
            m_Version = Application.ProductVersion;
        }
        /// <summary>
        /// Runs the constructor above and then sets the XAML.
        /// </summary>
        public RichText(Guid uniqueID, int uType, float DPI, DPoint sPoint, int parentWidth, int parentHeight,
            int myWidth, int myHeight, string myRTF,string myXaml, bool isPriv)
            : this(uniqueID,uType,DPI,sPoint,parentWidth,parentHeight,myWidth,myHeight,myRTF,isPriv) 
        {
            this.Xaml = myXaml;
        }
        #endregion
        #region RichText Functions
        /// <summary>
        /// Creates a throwaway RichTextBox and disposes it after the call. If anything throws here
        /// it logs the error and returns an empty string, whereas the overload below returns the
        /// input on error.
        /// </summary>
        public static string stripTabs(string rtfIn, int width, int height, bool isInkSpace , double scale)
        {
            try
            {
                using (RichTextBox r = new RichTextBox())
                {
                    return RichText.stripTabs(rtfIn, width, height, isInkSpace, scale, r);
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                return string.Empty;
            }
        }
        /// <summary>
        /// Returns null input, input without "\tab", and input containing "\trowd" (RTF table rows)
        /// unchanged; only other input is laid out in the control. Tabs are replaced because the
        /// layout is measured at the given width and height.
        /// </summary>
        public static string stripTabs(string rtfIn,int width, int height, bool isInkSpace,double scale, RichTextBox richTextBox1)
        {
            try
            {
                if (rtfIn == null || !rtfIn.Contains(@"\tab") || rtfIn.Contains(@"\trowd"))
                {
                    return rtfIn;
                }
                if (isInkSpace)
                {
                    // Converts ink-space sizes to pixels and then applies the scale; for example
                    // width 2540 at 96 DPI with scale 1.0 becomes 96.
                    width = (int)(InkSpaceConversion.InkSpaceToDIP(width)*scale);
                    height = (int)(InkSpaceConversion.InkSpaceToDIP(height)*scale);
                }
                if (richTextBox1 == null)
                {
                    using (RichTextBox r = new RichTextBox())
                    {
                        // Passes isInkSpace as false because width and height are already in
                        // pixels, so they are not converted a second time.
                        return RichText.stripTabs(rtfIn, width, height, false, scale, r);
                    }
                }
                // The size is set after loading because character x positions read below depend on
                // the control's layout width.
                richTextBox1.Rtf = rtfIn;
                richTextBox1.Width = width;
                richTextBox1.Height = height;

                int pos = 0;
                string strRichBoxText = richTextBox1.Text;
                // Works on the plain Text, whose character indexes match those used by Select and
                // GetPositionFromCharIndex.
                while ((pos = strRichBoxText.IndexOf('\t', pos)) >= 0)
                {
                    //Check the two previous characters, if they are on the same x coordinate put a carriage return in before the tab
                    //and recalculate text
                    //Fixes problem where the bullets didn't show up correctly.
                    if (pos > 1)
                    {
                        // Inserts a newline before the tab when the two previous characters share
                        // an x position and neither is a line break. pos is then advanced by one
                        // so it still points at the tab after the insertion.
                        if (richTextBox1.GetPositionFromCharIndex(pos - 1).X == richTextBox1.GetPositionFromCharIndex(pos - 2).X &&
                            richTextBox1.Text[pos - 1] != '\n' &&
                            richTextBox1.Text[pos - 2] != '\n')
                        {
                            richTextBox1.Select(pos, 0);
                            richTextBox1.SelectedText = "\n";
                            strRichBoxText = richTextBox1.Text;
                            pos = pos + 1;
                        }
                    }
                    // Skips a whole run of consecutive tabs. If the run reaches the end of the
                    // text, the loop stops and those trailing tabs are left in place.
                    int start = pos + 1;
                    while (start < strRichBoxText.Length && strRichBoxText[start] == '\t') start++;
                    if (start >= strRichBoxText.Length)
                    {
                        break;
                    }
                    // left is the x of the first tab and right is the x of the first character
                    // after the run, so right minus left is the width the tabs took up.
                    int left = richTextBox1.GetPositionFromCharIndex(pos).X;
                    int right = richTextBox1.GetPositionFromCharIndex(start).X;
                    // Remove the tab characters.
                    richTextBox1.Select(pos, start - pos);
                    // Replaces the tab run with one space. The space's width is then measured as
                    // the x of the next character minus the x of the space.
                    richTextBox1.SelectedText = " ";
                    start = pos + 1;

                    // See how much space we have.
                    left = richTextBox1.GetPositionFromCharIndex(pos).X;
                    int new_right = richTextBox1.GetPositionFromCharIndex(start).X;
                    int one_space_wid = new_right - left;

                    // See how many spaces we need to add to get to the right position.
                    int num_spaces = 0;
                    // Integer division; for example tabs spanning 40 px with 4 px spaces give 10.
                    // A zero space width or a zero quotient becomes 1. A negative quotient, which
                    // occurs when the next character sits left of the tab, as on a wrapped line,
                    // adds nothing.
                    if (one_space_wid != 0)
                        num_spaces = (right - left) / one_space_wid;
                    if (num_spaces == 0)
                        num_spaces = 1;

                    if (num_spaces > 0)
                    {
                        // Add the spaces.
                        char[] chars = new char[num_spaces - 1];
                        for (int i = 0; i < chars.Length; i++) chars[i] = ' ';
                        // After the replacement the caret sits just past the inserted space, so
                        // num_spaces − 1 further spaces go there; in the 40 px example, 9 more are
                        // added. When num_spaces is 1 the inserted string is empty.
                        richTextBox1.SelectedText = new string(chars);
                    }
                    // pos is not advanced: the next IndexOf starts at the space now at pos, and
                    // that space is not a tab.
                    strRichBoxText = richTextBox1.Text;
                }
                // Returns the RTF the control regenerates, not an edited copy of the input, so the
                // formatting is written the way the control writes it.
                rtfIn = richTextBox1.Rtf;
                return rtfIn;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                // rtfIn is reassigned only on success, so an exception returns the original input.
                return rtfIn;
            }
        }

        /// <summary>
        /// Returns 0 when no image reports an error. Otherwise err holds the code set by the last
        /// image that set it, since each later image overwrites it. An image already on disk, or a
        /// null server connection, is skipped without a request.
        /// </summary>
        public static int ProcessImages(List<Guid> imageGuids)
        {
            int err = 0;
            Int32 result = 0;
            string temp;
            foreach (Guid guid in imageGuids)
            {
                // The cache file is named by the image guid under %TEMP%\NordeDor\img30; that
                // folder must already exist.
                temp = Environment.GetEnvironmentVariable("TEMP") + "\\NordeDor\\img30\\" + guid.ToString();
                result = 0;
                try
                {
                    if (!File.Exists(temp) && ServerConnection.srv != null)//Use Get directly instead of find. Saves round trip.
                    {
                        bool cancelled = false;
                        do
                        {
                            byte[] imgData = null;
                            // If the server connection is gone by the time of the request, this
                            // fixed code is used in place of a server result and passes through
                            // the branches below like any other result.
                            result = ServerConnection.srv != null ? ServerConnection.srv.GetImage(ServerConnection.NodeID, guid, ref imgData) : 
                                900000102;
                            
                            // A zero result caches the bytes. A communication error triggers the
                            // retry prompt, and any other result is stored in err.
                            if (result == 0 && imgData != null)
                                RichText.Cache(imgData, temp);
                            else if (Errors.IsCommunicationError(result))
                            {
                                Log.WriteError("Error - ProcessImages:  Error Getting image from the server.  IMGID: " + guid.ToString() + " " + result);
                                // Retry repeats the request, because the loop continues while the
                                // result is a communication error. Cancel records the code and
                                // ends the attempts for this image only; the foreach moves on to
                                // the next GUID.
                                if (MessageBox.Show(Errors.getMessage(result), Properties.Resources.NordeDor, MessageBoxButtons.RetryCancel, 
                                    MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) == DialogResult.Cancel)
                                {
                                    err = result;
                                    cancelled = true;
                                }
                            }
                            else
                                err = result;
                        }
                        while(!cancelled && Errors.IsCommunicationError(result));
                    }
                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                    // An exception is logged and recorded as a fixed code, and processing
                    // continues with the next image.
                    err = 900001004;
                }
            }
            return err;
        }
        private static void Cache(byte[] imgData, string filepath)
        {
            // An existing file is never overwritten. A failed write removes the partial file so
            // it is not treated as cached.
            if (!File.Exists(filepath))
            {
                // FileShare.ReadWrite lets other handles read or write the file while it is being
                // written.
                using (FileStream fs = new FileStream(filepath, FileMode.Create, FileAccess.Write, FileShare.ReadWrite))
                {
                    try
                    {
                        fs.Write(imgData, 0, imgData.Length);
                    }
                    catch (Exception ex)
                    {
                        Log.WriteException(ex);
                        // The stream is closed before the delete so the file handle is released.
                        // The Close in finally then runs again on an already closed stream, which
                        // has no effect.
                        fs.Close();
                        File.Delete(filepath);
                    }
                    finally { fs.Close(); }
                }
            }
        }
        #endregion

        public override GraphicsObject Copy()
        {
            // The clone shares its strings with the original; they are immutable, so this gives an
            // independent copy.
            return (RichText)this.MemberwiseClone();
        }
    }
}
