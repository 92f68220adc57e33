using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Reflection;

namespace C1.Web.Editor
{
	/// <summary>
	/// Stores dictionary strings in the table where the key is string CRC, and the value - 
	/// the flags denote if the word should be checked is a case-sensitive way. While word 
	/// cannot be stored in multiple cases simultaneously (i.e. only one variant of "War" or 
	/// "war"), the CRC of two variants (with capital letter or not) can be stored, as long as
	/// they are differing:
	/// "war" case-sensitive = false is typically contained in the dictionary;
	/// "War" case-sensitive = true to help differentiate between WAR (conflict) and war.
	/// </summary>
	internal class WordHashDictionary : Dictionary<long, byte>
	{
		/// <summary>
		/// Keys are 64-bit hashes of lowercased words, so two words that collide on both halves of
		/// the hash are treated as the same word.
		/// </summary>
		public WordHashDictionary(int initialCapacity) : base(initialCapacity)
		{ }

		public bool AddWord(string str)
		{
			// Blank and whitespace-only entries are ignored, and false is returned for them.
			str = str.Trim();
			if (str.Length > 0)
			{
				long hash = ComputeHash(str.ToLowerInvariant());

				byte flags;
				// A flag of 0 (any case allowed) is never narrowed to 1. A flag of 1 can be
				// replaced by a later lowercase entry.
				if (TryGetValue(hash, out flags) && flags == 0)
					// Case-insensitive string was added before - do not override it.
					return false;

				// A flag of 1 means the word was stored capitalized. ContainsWord then rejects it
				// when it is lowercase.
				this[hash] = (byte)(Char.IsUpper(str, 0) ? 1 : 0);
				return true;
			}
			return false;
		}

		public bool ContainsWord(string str)
		{
			long hash = ComputeHash(str.ToLowerInvariant());
			byte flags;
			if (TryGetValue(hash, out flags))
			{
				// Only the first letter is checked. For example, with "War" stored, "war" is
				// rejected while "WAR" and "War" are accepted.
				if (flags == 1 && str.Length > 0 && Char.IsLower(str, 0))
					return false;
				else
					return true;
			}
			return false;
		}
		public DictionaryState LoadDictionary(SpellDictionary dict, string fileName, string password)
		{
			DictionaryState state = DictionaryState.InvalidFileFormat;
			try
			{
				// No file name selects the embedded resource. No password is applied to that
				// reader.
				if (string.IsNullOrEmpty(fileName))
				{
					string resName = SpellCheckerControl.DictionaryResourceName;
					using (Stream stream = this.GetType().Assembly.GetManifestResourceStream(resName))
					{
						DictionaryFile reader = new DictionaryFile(stream);
						state = FillFromStream(dict, reader);
					}
				}
				else
				{
					if (!File.Exists(fileName))
					{
						state = DictionaryState.FileNotFound;
					}
					else if (!DictionaryFile.IsZipFile(fileName))
					{
						state = DictionaryState.InvalidFileFormat;
					}
					else
					{
						DictionaryFile reader = new DictionaryFile(fileName, false);
						reader.Password = password;
						state = FillFromStream(dict, reader);
					}
				}
			}
			catch
			{
			}
			return state;
		}

		private DictionaryState FillFromStream(SpellDictionary dict, DictionaryFile reader)
		{
			foreach (ZipEntry item in reader.Entries)
			{
				if (!item.Validate())
				{
					// The first entry that fails validation stops loading as a wrong password.
					// Words read from earlier entries remain in the table.
					return DictionaryState.InvalidPassword;
				}
				if( item.GetFileName().EndsWith( ".words", StringComparison.InvariantCultureIgnoreCase ) )
				{
					using( Stream stream = item.OpenStream() )
					using( StreamReader sr = new StreamReader(stream, Encoding.UTF8) )
					{
						string s = sr.ReadLine();
						while (s != null)
						{
							// The first token is the stem. Each later token is a suffix appended
							// to it. For example, "walk s ed" adds walk, walks and walked.
							string[] words = s.Split(new char[] { '\t', ' ' });

							AddWord( words[0] );
							for( int i = 1; i < words.Length; i++ )
								AddWord( words[0] + words[i] );

							s = sr.ReadLine();
						}
					}
				}
				else if( String.Compare( item.GetFileName(), "rules", true ) == 0 )
				{
					using( Stream stream = item.OpenStream() )
					using( StreamReader sr = new StreamReader(stream, Encoding.UTF8) )
					{
						string s = sr.ReadLine();
						while (s != null)
						{
							string[] words = s.Split(new char[] { ' ' });
							if (words.Length > 0)
							{
								if (words[0].StartsWith("IgnorePrefix", StringComparison.InvariantCultureIgnoreCase))
								{
									// Each IgnorePrefix line replaces earlier prefixes instead of
									// adding to them.
									dict.prefixes.Clear();
									for (int i = 1; i < words.Length; i++)
									{
										dict.prefixes.Add(words[i]);
									}
								}
								else if (words[0].StartsWith("IgnoreSuffix", StringComparison.InvariantCultureIgnoreCase))
								{
									// Each IgnoreSuffix line replaces earlier suffixes instead of
									// adding to them.
									dict.suffixes.Clear();
									for (int i = 1; i < words.Length; i++)
									{
										dict.suffixes.Add(words[i]);
									}
								}
							}
							s = sr.ReadLine();
						}
					}
				}
			}
			return DictionaryState.Loaded;
		}

		/// <summary>
		/// Gets hash value from string.
		/// </summary>
		/// <param name="str"></param>
		/// <returns></returns>
		public static long ComputeHash(string str)
		{
			uint crc32Value = 0xFFFFFFFF;
			uint[] table = Crc32Checksum.Table;
			for (int i = 0; i < str.Length; ++i)
			{
				//utf-16 encoding codepoint
				char ch = str[i];

				// do all the bytes
				byte ch1 = (byte)(ch & 0xff);
				byte ch2 = (byte)((ch & 0xff00) >> 8);
				// A char is 16 bits, so the ch3 and ch4 bytes are always 0 but still pass through
				// the CRC. The hash depends on this byte order.
				byte ch3 = (byte)((ch & 0xff0000) >> 16);
				byte ch4 = (byte)((ch & 0xff000000) >> 24);
				crc32Value = table[(int)(crc32Value ^ ch1) & 0xFF] ^ (crc32Value >> 8);
				crc32Value = table[(int)(crc32Value ^ ch2) & 0xFF] ^ (crc32Value >> 8);
				crc32Value = table[(int)(crc32Value ^ ch3) & 0xFF] ^ (crc32Value >> 8);
				crc32Value = table[(int)(crc32Value ^ ch4) & 0xFF] ^ (crc32Value >> 8);
			}
			crc32Value = crc32Value ^ 0xFFFFFFFF;

			//main purpose of hash change is to decrease collisions count
			return (long)(crc32Value | ((long)str.GetHashCode() << 32));
		}
	}
}
