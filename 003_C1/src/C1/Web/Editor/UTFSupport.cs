using System;
using System.Text;

namespace C1.Web.Editor
{
	/// <summary>
	/// Helper for UTF 8 work.
	/// </summary>
	public class UTFSupport
	{
		/// <summary>
		/// The two arrays are parallel: the character at index i maps to the token at index i.
		/// Their length and order must stay aligned.
		/// </summary>
		private static char[] _UnsafeChars = 
		{
			'\n', '\r', '"', '@', '+', '\'', '<', '>', '%'
		};

		private static string[] _UnsafeStrings = 
		{
			"!ESC!NN!", "!ESC!RR!", "!ESC!01!", "!ESC!02!", "!ESC!03!", "!ESC!04!", "!ESC!05!", "!ESC!06!", "!ESC!07!"
		};

        /// <summary>
        ///  Encodes string for unsafe chars replacing it by safe strings.
        /// </summary>
        /// <param name="s">String to encode</param>
		public static string EncodeString(string s)
		{
			for (int i = 0; i < _UnsafeChars.Length; i++)
				s = s.Replace(_UnsafeChars[i].ToString(), _UnsafeStrings[i]);
			return s;
		}

        /// <summary>
        /// Decodes string from UNESCAPE Javascript function and UrlDecode and then replaces safe strings by unsafe chars.
        /// </summary>
        /// <param name="s">String to decode.</param>
		public static string DecodeString(string s)
		{
			// URL decoding runs before the tokens are restored. Tokens contain none of the escaped
			// characters, so decoding leaves them intact.
			s = System.Web.HttpUtility.UrlDecode(s, Encoding.UTF8);
			for (int i = 0; i < _UnsafeStrings.Length; i++)
				s = s.Replace(_UnsafeStrings[i], _UnsafeChars[i].ToString());
			return s;
		}
	}
}
