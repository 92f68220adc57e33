using System;
using System.Text;

namespace Tapi2Lib
{
    // helpers for the variable part of the TAPI structures
    public sealed class CAPIUtils
    {
        private CAPIUtils() { }

        /// <summary>
        /// reads a string of size bytes at offset of the buffer returned by a TAPI call;
        /// a size of 0 gives an empty string, the terminating null is cut off
        /// </summary>
        public static string StringFromByteArray(byte[] buffer, int offset, int size, Decoder dc)
        {
            if (size <= 0) return string.Empty;
            char[] chars = new char[dc.GetCharCount(buffer, offset, size)];
            dc.GetChars(buffer, offset, size, chars, 0);
            return new string(chars).TrimEnd('\0');
        }
    }
}
