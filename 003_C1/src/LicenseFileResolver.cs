/*
 * Finds the saved license key text for a type. It asks the LicenseContext first, then falls back
 * to a process-wide cache filled from .licenses data. On a cache miss it loads either the license
 * file named in the AppDomain setup, fetched through WebClient, or a ".licenses" manifest resource
 * from the given assembly, the entry assembly or a loaded assembly. The nested parser steps
 * through that binary data by fixed byte layouts and pulls out two string arrays of keys and
 * values, which LoadLicenses merges into the cache. Every lookup ends by reading the cache, so a
 * type missing from the loaded data yields null.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Net;
using System.Reflection;
using System.Reflection.Emit;
using System.Security;
using System.Text;

internal static class LicenseFileResolver
{
	/// <summary>
	/// Keyed by assembly-qualified type name and never cleared, so entries loaded earlier stay
	/// available to later lookups for any type.
	/// </summary>
	private static Hashtable savedKeys = new Hashtable();

	internal static string ResolveLicenseKey(LicenseContext context, Type type, Assembly assembly)
	{
		// A null from the context is returned as it is, so the file-based fallback runs only when
		// this call throws.
		try
		{
			return context.GetSavedLicenseKey(type, assembly);
		}
		catch (Exception)
		{
		}
		string key = (string)savedKeys[type.AssemblyQualifiedName];
		if (key != null)
		{
			return key;
		}
		Uri licenseUri = null;
		// The setup's license file is used only when no assembly was passed, and only if both it
		// and the application base are set; it is resolved relative to that base.
		if (assembly == null)
		{
			AppDomainSetup setup = AppDomain.CurrentDomain.SetupInformation;
			string licenseFile = setup.LicenseFile;
			string applicationBase = setup.ApplicationBase;
			if (licenseFile != null && applicationBase != null)
			{
				licenseUri = new Uri(new Uri(applicationBase), licenseFile);
			}
		}
		if (licenseUri == null)
		{
			if (assembly == null)
			{
				assembly = Assembly.GetEntryAssembly();
			}
			if (assembly == null)
			{
				Assembly[] assemblies = AppDomain.CurrentDomain.GetAssemblies();
				// The array is reversed so assemblies are tried from the end of the list that
				// GetAssemblies returns. The loop stops at the first assembly that has a matching
				// resource.
				Array.Reverse(assemblies);
				foreach (Assembly candidate in assemblies)
				{
					if (!(candidate is AssemblyBuilder))
					{
						try
						{
							string fileName = GetLocalPath(candidate.EscapedCodeBase);
							// Only the file name is kept, so a code base ending in "/bin/App.exe"
							// leads to a search for "App.exe.licenses".
							fileName = new FileInfo(fileName).Name;
							Stream stream = FindLicenseResource(candidate, fileName + ".licenses");
							if (stream != null)
							{
								LoadLicenses(stream, fileName);
								break;
							}
						}
						catch (SecurityException)
						{
						}
					}
				}
			}
			else if (!(assembly is AssemblyBuilder))
			{
				// The manifest module name, for example "App.exe", gives both the resource name
				// and the name passed to LoadLicenses.
				string moduleName = assembly.ManifestModule.Name;
				string resourceName = moduleName + ".licenses";
				Stream stream = FindLicenseResource(assembly, resourceName);
				if (stream != null)
				{
					LoadLicenses(stream, moduleName);
				}
			}
		}
		else
		{
			Stream stream = OpenLicenseFile(licenseUri);
			if (stream != null)
			{
				string[] segments = licenseUri.Segments;
				string lastSegment = segments[segments.Length - 1];
				// The last URI segment loses its final extension, so "App.exe.licenses" becomes
				// "App.exe". A segment with no dot makes LastIndexOf return -1, and Substring then
				// throws.
				string name = lastSegment.Substring(0, lastSegment.LastIndexOf("."));
				LoadLicenses(stream, name);
			}
		}
		return (string)savedKeys[type.AssemblyQualifiedName];
	}

	private static string GetLocalPath(string codeBase)
	{
		Uri uri = new Uri(codeBase);
		// Uri moves a '#' in a path into Fragment, so appending the fragment restores the full
		// local path.
		return uri.LocalPath + uri.Fragment;
	}

	private static Stream FindLicenseResource(Assembly assembly, string resourceName)
	{
		// The simple assembly name is the part of FullName before the first comma.
		string shortName = assembly.FullName.Split(',')[0];
		foreach (string name in assembly.GetManifestResourceNames())
		{
			// A case-insensitive match takes the resource's real casing. With no match, the
			// requested name is passed on unchanged, and GetManifestResourceStream returns null if
			// no such resource exists.
			if (string.Compare(name, resourceName, StringComparison.OrdinalIgnoreCase) == 0 ||
				string.Compare(name, shortName + ".exe.licenses", StringComparison.OrdinalIgnoreCase) == 0 ||
				string.Compare(name, shortName + ".dll.licenses", StringComparison.OrdinalIgnoreCase) == 0)
			{
				resourceName = name;
				break;
			}
		}
		return assembly.GetManifestResourceStream(resourceName);
	}

	private static void LoadLicenses(Stream stream, string name)
	{
		// The constructor reads and parses the whole stream, so layout errors surface as
		// exceptions thrown from this line.
		LicenseFileParser parser = new LicenseFileParser(stream);
		if (parser != null && parser.IsValid())
		{
			Hashtable keys = parser.ToHashtable();
			foreach (string keyName in keys.Keys)
			{
				// Uses indexer assignment, so a key that is already cached is replaced instead of
				// raising a duplicate error.
				savedKeys[keyName] = keys[keyName];
			}
		}
	}

	private static Stream OpenLicenseFile(Uri uri)
	{
		WebClient client = new WebClient();
		client.Credentials = CredentialCache.DefaultCredentials;
		return client.OpenRead(uri.ToString());
	}

	/// <summary>
	/// Reads the whole stream into memory and walks it with a single position cursor. The buffer is
	/// dropped once Parse finishes.
	/// </summary>
	private class LicenseFileParser
	{
		private string[] keys;
		private string[] values;
		private string fileName;
		private byte[] buffer;
		private int bytesRead;
		private int position;
		private bool valid = true;
		/// <summary>
		/// Maps record object ids to the strings and arrays already read, so a later reference
		/// record can return a string stored earlier.
		/// </summary>
		private Dictionary<int, object> objectTable = new Dictionary<int, object>();

		public LicenseFileParser(Stream stream)
		{
			// Expects a seekable stream whose Length fits in an int. A single Read fills the
			// buffer, and bytesRead records how many bytes arrived; Parse later checks its final
			// position against that count.
			int length = (int)stream.Length;
			buffer = new byte[length];
			bytesRead = stream.Read(buffer, 0, buffer.Length);
			Parse();
			buffer = null;
		}

		public bool IsValid()
		{
			return valid;
		}

		public Hashtable ToHashtable()
		{
			Hashtable table = null;
			if (valid)
			{
				table = new Hashtable();
				for (int i = 0; i < keys.Length; i++)
				{
					// Keys and values are paired by index. Hashtable.Add throws if the same key
					// appears twice.
					table.Add(keys[i], values[i]);
				}
			}
			return table;
		}

		/// <summary>
		/// Removes spaces from the pattern, then advances position by one byte per hex pair. For
		/// example, "00090500 0000" has 12 hex digits and moves the cursor 6 bytes.
		/// </summary>
		private void Skip(string pattern)
		{
			string hex = pattern.Replace(" ", string.Empty);
			for (int i = 0; i < hex.Length / 2; i++)
			{
				string pair = hex.Substring(i * 2, 2);
				byte expected = byte.Parse(pair, NumberStyles.HexNumber);
				byte actual = buffer[position + i];
			}
			position += hex.Length / 2;
		}

		private int ReadEncodedInt()
		{
			// Each byte contributes its low 7 bits, and a high bit means another byte follows, up
			// to three bytes in all. For example, 0x85 followed by 0x01 gives 5 | (1 << 7) = 133.
			int value = ReadByte();
			if (value > 127)
			{
				int next = ReadByte();
				value = (value & 0x7F) | ((next & 0x7F) << 7);
				if (next > 127)
				{
					int third = ReadByte();
					value |= third << 14;
				}
			}
			return value;
		}

		private byte ReadByte()
		{
			byte value = buffer[position];
			position++;
			return value;
		}

		private int ReadInt32()
		{
			// Reads little-endian, with the byte at position as the lowest, so 05 00 00 00 reads
			// as 5.
			int value = buffer[position] | buffer[position + 1] << 8 | buffer[position + 2] << 16 | buffer[position + 3] << 24;
			position += 4;
			return value;
		}

		private void StoreObject(int objectId, object value)
		{
			objectTable[objectId] = value;
		}

		private object GetObject(int objectId)
		{
			object value = objectTable[objectId];
			return value;
		}

		private string ReadString()
		{
			// A record starts with a type byte and a 4-byte object id. Type 6 holds inline text
			// that is stored under its id, type 9 refers back to an id already stored, and any
			// other type throws.
			int recordType = ReadByte();
			int objectId = ReadInt32();
			if (recordType == 9)
			{
				string reference = (string)GetObject(objectId);
				return reference;
			}
			if (recordType == 6)
			{
				int length = ReadEncodedInt();
				// The length counts bytes, not characters, so the UTF-8 text is decoded from
				// exactly that many bytes before the cursor moves past them.
				char[] chars = Encoding.UTF8.GetChars(buffer, position, length);
				string text = new string(chars);
				position += length;
				StoreObject(objectId, text);
				return text;
			}
			throw new Exception("invalid file");
		}

		private string[] ReadStringArray()
		{
			// Skips one record byte, then reads the array's object id, its element count and that
			// many string records.
			Skip("10");
			int objectId = ReadInt32();
			int count = ReadInt32();
			List<string> items = new List<string>();
			for (int i = 0; i < count; i++)
			{
				string item = ReadString();
				items.Add(item);
			}
			string[] result = items.ToArray();
			StoreObject(objectId, result);
			return result;
		}

		private void Parse()
		{
			// Only fileName, one single byte and the two string arrays are read between these
			// fixed runs, so the layout must line up byte for byte for those reads to land right.
			Skip("00010000 00ffffff ff010000 00000000");
			Skip("00100100 00000200 0000             ");
			fileName = ReadString();
			Skip("           090300 00000403 0000001c");
			Skip("53797374 656d2e43 6f6c6c65 6374696f");
			Skip("6e732e48 61736874 61626c65 07000000");
			Skip("0a4c6f61 64466163 746f7207 56657273");
			Skip("696f6e08 436f6d70 61726572 10486173");
			Skip("68436f64 6550726f 76696465 72084861");
			Skip("73685369 7a65044b 65797306 56616c75");
			Skip("65730000 03030005 050b081c 53797374");
			Skip("656d2e43 6f6c6c65 6374696f 6e732e49");
			Skip("436f6d70 61726572 24537973 74656d2e");
			Skip("436f6c6c 65637469 6f6e732e 49486173");
			Skip("68436f64 6550726f 76696465 7208ec51");
			Skip("383f");
			ReadByte();
			Skip("      00 00000a0a 0b000000 09040000");
			Skip("00090500 0000");
			// Keys are read before values, matching the order in which ToHashtable pairs them by
			// index.
			keys = ReadStringArray();
			values = ReadStringArray();
			Skip("0b");
			// Throws if the cursor does not end exactly at the number of bytes read.
			if (position != bytesRead)
			{
				throw new Exception("LicenseFileReader5");
			}
		}
	}
}
