/*
 * Holds what a load operation passes around: text data, an optional target Type, a StreamReader, a
 * message and a return code, next to the arg type inherited from NordeDorArgs. All five properties
 * are plain get and set pairs with no checks, so they accept null and zero.
 */
using System;
using System.IO;

namespace NordeDor.ElviLio
{
    public class NordeDorLoadArgs : NordeDorArgs
    {
        string p_Data;
        Type p_Type;
        StreamReader p_Stream;
        string p_Message;
        int p_retCode;

        public StreamReader DataStream
        {
            get { return p_Stream; }
            set { p_Stream = value; }
        }
        public string Message
        {
            get { return p_Message; }
            set { p_Message = value; }
        }

        public int retCode
        {
            get { return p_retCode; }
            set { p_retCode = value; }
        }

        public string Data
        {
            get { return p_Data; }
            set { p_Data = value; }
        }

        public Type theType
        {
            get { return p_Type; }
            set { p_Type = value; }
        }

        public NordeDorLoadArgs()
        {
        }

        /// <summary>
        /// Full Constructor
        /// </summary>
        public NordeDorLoadArgs(String str, NordeDorArgType t_type, Type oType)
        {
            // Type is inherited from NordeDorArgs; the stream, message and code stay unset until
            // assigned.
            this.Type = t_type;
            this.p_Data = str;
            this.p_Type = oType;
        }

        /// <summary>
        /// If you don't need to use the Type param
        /// </summary>
        public NordeDorLoadArgs(String str, NordeDorArgType t_type)
        {
            // Same as the full constructor, except that theType stays null.
            this.Type = t_type;
            this.p_Data = str;
        }

        public NordeDorLoadArgs(NordeDorArgType t_type) 
        {
            // Only the arg type is set; Data and theType stay null.
            this.Type = t_type;
        }
    }
}
