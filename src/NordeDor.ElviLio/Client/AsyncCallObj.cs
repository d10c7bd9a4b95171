/*
 * Holds plain public fields for one asynchronous call: integers, a byte array, two objects, two
 * Guids and a string, with no behavior of its own.
 */
using System;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using NordeDor.ElviLio.Controls;

namespace NordeDor.ElviLio.Client
{
    public class AsyncCallObj
    {
        public int Tran;
        public byte[] Byte_1;
        public object obj_1;
        public object obj_2;
        /// <summary>
        /// RetCode starts at 0, and the Guid and string fields start as Guid.Empty and an empty
        /// string rather than null.
        /// </summary>
        public int RetCode = 0;
        public int Int_1;
        public Guid Node = Guid.Empty;
        public Guid Guid_1 = Guid.Empty;
        public string String_1 = string.Empty;
    }
}
