/*
 * Builds single log entries as strings, each starting with a yyyy-MM-dd HH:mm:ss.ffff timestamp in
 * the invariant culture and ending in CRLF. FormatInfo turns a byte buffer or a stream into text
 * with its length and a title. FormatInfoString and FormatInfoStringSB add the thread id.
 * FormatInfoDump lays the bytes out as a hex and ASCII table of 16 bytes per row.
 */
using System;
using System.Text;
using System.IO;
using System.Globalization;
using System.Threading;

namespace NordeDor.Common
{
	/// <summary>
	/// The NordeDorDebugInfo class is responsible for formatting the time and data written to the log file.
	/// </summary>
	public class NordeDorDebugInfo
	{
		public static string FormatInfo(byte[] buf, int nLength, string strTitle) 
		{
			string strData = "";
			DateTime current = DateTime.Now;
			strData = current.ToString("yyyy-MM-dd HH:mm:ss.ffff ", DateTimeFormatInfo.InvariantInfo);
			strData += " Length: " + nLength.ToString() + " " + strTitle + " ";
			System.Text.Encoding enc = System.Text.Encoding.UTF8;
			// Decodes only the first nLength bytes as UTF-8, so nLength must not exceed
			// buf.Length.
			string strCR = enc.GetString(buf,0,nLength);
			strData += strCR;
			strData += "\r\n";
			return strData;
		}

		public static string FormatInfo(Stream strm, string strTitle)
		{
			string strData = "";
			DateTime current = DateTime.Now;
			strData = current.ToString("yyyy-MM-dd HH:mm:ss.ffff ", DateTimeFormatInfo.InvariantInfo);
			// Length reports the whole stream, but reading starts at the current position, so a
			// stream already read shows its length with little or no text.
			strData += " Length: " + strm.Length.ToString() + " " + strTitle + " ";
			System.Text.Encoding enc = System.Text.Encoding.UTF8;
			StreamReader input = new StreamReader(strm);
			strData += input.ReadToEnd();
			strData += "\r\n";
			return strData;
		}

		public static string FormatInfoString(string strMessage, string strTitle)
		{
            
            StringBuilder strInfo = new StringBuilder();
			strInfo.Append(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.ffff ", DateTimeFormatInfo.InvariantInfo));
			// The thread id is padded to 4 characters, e.g. 12 becomes "  12".
			strInfo.Append(" " + Thread.CurrentThread.ManagedThreadId.ToString().PadLeft(4, Convert.ToChar(" ")) + " ");
			strInfo.Append(strTitle + " ");
			strInfo.Append(strMessage);
			// Removes trailing NUL characters from the message; the space after the title stops
			// the loop before the builder empties.
			while (strInfo[strInfo.Length - 1] == 0)
				strInfo.Remove(strInfo.Length -1,1);
			strInfo.Append("\r\n");
			return strInfo.ToString();
		}
        public static StringBuilder FormatInfoStringSB(string strMessage, string strTitle)
        {

            StringBuilder strInfo = new StringBuilder();
            strInfo.Append(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.ffff ", DateTimeFormatInfo.InvariantInfo));
            strInfo.Append(" " + Thread.CurrentThread.ManagedThreadId.ToString().PadLeft(4, Convert.ToChar(" ")) + " ");
            strInfo.Append(strTitle + " ");
            strInfo.Append(strMessage);
            while (strInfo[strInfo.Length - 1] == 0)
                strInfo.Remove(strInfo.Length - 1, 1);
            strInfo.Append("\r\n");
            return strInfo;
        }

		public static string FormatInfoDump(byte[] buf, int nLength, string strTitle) 
		{
			string strMessage = "";
			string strLineAddress;
			string strAsciiDump;
			string strHexDump;
			string strHex;
			int nRemainder = nLength % 16;
			int nPreLength;
			int nSub;
			int nMaxLoops;
			DateTime current = DateTime.Now;
			strMessage = current.ToString("yyyy-MM-dd HH:mm:ss.ffff ", DateTimeFormatInfo.InvariantInfo);
			strMessage += " Length: " + nLength.ToString() + " " + strTitle + "\r\n";

			// Rows are rounded up to whole multiples of 16: a length of 20 has remainder 4, so
			// nMaxLoops is 32 and two rows start at offsets 00000000 and 00000010.
			if (nRemainder == 0)
				nMaxLoops = nLength;
			else
				nMaxLoops = nLength + (16 - nRemainder);

			for (nSub = 0; nSub < nMaxLoops; nSub += 16)
			{
				strLineAddress = nSub.ToString("X");
				strLineAddress = strLineAddress.PadLeft(8, '0');
				strLineAddress += " ";

				// The last row may be short: with a length of 20, the second row holds 20 - 16 = 4
				// bytes.
				if ( nLength < (nSub + 16))
					nPreLength = nLength - nSub;
				else
					nPreLength = 16;

				strHexDump = "";
				strAsciiDump = "";

				for(int nPreSub = 0; nPreSub < nPreLength; nPreSub++)
				{
					// Only bytes 32 through 126 show as characters; all others print as a dot.
					if ((buf[nSub + nPreSub] >= 32)  && (buf[nSub + nPreSub] <= 126))
					{
						strAsciiDump += (char)buf[nSub + nPreSub];
					}
					else
						strAsciiDump += ".";

					strHex = buf[nSub + nPreSub].ToString("X");
					strHex = strHex.PadLeft(2, '0');
					strHexDump += strHex;
					strHexDump += " ";
				}

				// Short rows are padded with three spaces per missing hex byte and one per missing
				// character, so the ASCII column lines up with full rows.
				if (nPreLength != 16)
				{
					for(int nPadSub = 0; nPadSub < (16 - nPreLength); nPadSub++)
					{
						strAsciiDump += " ";
						strHexDump += "   ";
					}
				}

				strMessage += strLineAddress;
				strMessage += strHexDump;
				strMessage += strAsciiDump;
				strMessage += "\r\n";
			}
			return strMessage;
		}
	}
}
