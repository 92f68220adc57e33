using System;
using System.IO;
using System.Text;

/// <summary>
/// An instance of a file or directory that has bean compressed.
/// </summary>
internal class ZipEntry
{
	/// <summary>
	/// Fixed header sizes before the variable-length name, extra field and comment; the write
	/// methods return these plus the variable lengths.
	/// </summary>
	internal const int CentralHeaderSize = 46;
	internal const int LocalHeaderSize = 30;

	internal DictionaryFile owner;
	// Header info.
	#region Local header

	internal short VersionMadeBy;		// version made by
	internal short VersionNeeded;		// version needed to extract
	internal short Flags;			// general purpose bit flag 
	internal short Compression;		// compression method
	internal short ModifiedTime;		// last mod file time
	internal short ModifiedDate;		// last mod file date
	/// <summary>
	/// Sizes and CRC are signed 32-bit values, so entries of 2 GB or more read back negative.
	/// </summary>
	internal int Crc32;			// crc-32
	internal int CompressedSize;		// compressed Size
	internal int UncompressedSize;		// uncompressed file size
	#endregion
	#region Central header
	internal short FileNameLength;		// file name length
	internal short ExtraLength;		// extra field length
	internal short CommentLength;		// file comment length 
	internal short DiskNumberStart;		// disk number start
	internal short InternalAttributes;	// internal file attributes 
	internal int ExternalAttributes;	// external file attributes
	internal uint LocalHeaderOffset;	// relative offset of local header
	#endregion

	internal string FileName;         // file name (filename.ext)
	internal byte[] Extra;        // extra field
	internal string Comment;        // file comment 

	internal ZipEntry(DictionaryFile zip)
	{
		owner = zip;
	}

	#region Properties

	/// <summary>
	/// File name of entry 
	/// </summary>
	public string GetFileName() { return this.FileName; }
	/// <summary>
	/// Uncompressed file Length
	/// </summary>
	public int GetUncompressedSize() { return UncompressedSize; }
	/// <summary>
	/// Compressed size
	/// </summary>
	public int GetCompressedSize() { return CompressedSize; }
	/// <summary>
	/// CRC-32 checksum of the entry
	/// </summary>
	public int GetCrc32() { return Crc32; }
	/// <summary>
	/// Returns the time the entry was last modified
	/// </summary>
	public DateTime GetLastModified()
	{
		// Returns DateTime.MinValue when the stored DOS date is zero or invalid.
		return DosTime2DateTime(ModifiedDate, ModifiedTime);
	}
	/// <summary>
	/// Gets comment stored entry.
	/// </summary>
	public string GetComment()
	{
		return this.Comment;
	}
	/// <summary>
	/// Sets the file name of the entry.
	/// </summary>
	public void SetFileName(string value)
	{
		// Renaming goes through the owner, so the entry's own name changes only if the owner
		// updates it.
		owner.Modify(this.GetFileName(), value);
	}
	/// <summary>
	/// Gets entry attributes.
	/// </summary>
	public FileAttributes GetAttributes()
	{
		return (FileAttributes)this.ExternalAttributes;
	}
	/// <summary>
	/// Is Encrypted
	/// </summary>
	public bool IsEncrypted()
	{
		// bit 0 if set, indicates that the file is encrypted
		return ((Flags & 1) != 0);
	}
	#endregion
	#region Methods
	/// <summary>
	/// Test file
	/// </summary>
	public bool VerifyChecksum()
	{
		long totalRead = 0;
		Stream inputStream = null;
		try
		{
			inputStream = OpenStream();
			Crc32Checksum crc = new Crc32Checksum();

			// Reads at most UncompressedSize bytes in 32 KB chunks and stops early when the stream
			// ends.
			int left = UncompressedSize; // entry size
			byte[] buffer = new byte[DictionaryFile.BufferSize];
			while (left > 0)
			{
				int toRead = Math.Min(buffer.Length, left);
				int len = inputStream.Read(buffer, 0, toRead);
				if (len == 0)
				{
					break;
				}
				left -= len;
				totalRead = crc.ComputeChecksum(totalRead, buffer, 0, len);
			}
		}
		catch
		{
			// The exception is rethrown, so this assignment never reaches the return value.
			totalRead = Crc32 + 1;
			throw;
		}
		finally
		{
			if (inputStream != null) inputStream.Close();
		}
		// Only the low 32 bits of the running checksum are compared with the stored signed CRC.
		return (int)totalRead == Crc32;
	}

	/// <summary>
	/// check if the given password is valid for this entry
	/// </summary>
	public bool Validate()
	{
		return owner.TestEntry(this);
	}

	/// <summary>
	/// Open a stream for specified entry
	/// </summary>
	public Stream OpenStream()
	{
		return owner.OpenEntryStream(this);
	}
	/// <summary>
	/// Extract current entry to specified file
	/// </summary>
	public void ExtractTo(string fileName)
	{
		owner.ExtractEntry(this, fileName);
	}
	/// <summary>
	/// Remove current entry from the zip file
	/// </summary>
	public void Remove()
	{
		owner.RemoveEntry(this);
	}

	/// <summary>
	/// Read the local header of the entry.
	/// </summary>
	internal bool ReadLocalHeader(Stream stream)
	{
		//Set stream position to local header
		stream.Position = owner.StartOffset + LocalHeaderOffset;
	
		BinaryReader reader = new BinaryReader(stream);

		// Localheader signature 4
		byte[] signature = reader.ReadBytes(LocalHeaderSignature.Length);
		// Returns false instead of throwing when the signature is truncated or does not match, so
		// callers can reject the entry.
		if(signature.Length != LocalHeaderSignature.Length ||
			!DictionaryFile.MatchSignature(signature, LocalHeaderSignature, 0))
			return false;

		// extract version 2
		this.VersionNeeded = reader.ReadInt16();
		// general purpose bit flag 2
		this.Flags = reader.ReadInt16();
		// compression method 2
		this.Compression = reader.ReadInt16();
		// date and time 4
		ModifiedTime = reader.ReadInt16();
		ModifiedDate = reader.ReadInt16();

		// CRC32 4
		int Crc = reader.ReadInt32();

		// compressed size 4
		int compressedSize = reader.ReadInt32();

		// uncompressed size 4
		int uncompressedSize = reader.ReadInt32();

		// filename length 2
		this.FileNameLength = reader.ReadInt16();
		// extra length 2
		this.ExtraLength = reader.ReadInt16();

		// Sanity check
		if (!HasDataDescriptor() && Crc != 0 && uncompressedSize > 0 && compressedSize > 0)
		{
			this.Crc32 = Crc;
			this.CompressedSize = compressedSize;
			this.UncompressedSize = uncompressedSize;
		}
		return true;
	}
	/// <summary>
	/// Read the CentralHeader from the given stream position.
	/// </summary>
	internal bool ReadCentralHeader(Stream stream)
	{
		Encoding encoding = EntryEncoding.DefaultEncoding;
		BinaryReader reader = new BinaryReader(stream);
		// CentralHeader signature 4
		byte[] signature = reader.ReadBytes(CentralHeaderSignature.Length);
		// False marks the end of the central directory or a mismatch, not an error.
		if (signature.Length != CentralHeaderSignature.Length || !DictionaryFile.MatchSignature(signature, CentralHeaderSignature, 0))
			return false;
		this.VersionMadeBy = reader.ReadInt16();
		this.VersionNeeded = reader.ReadInt16();
		this.Flags = reader.ReadInt16();
		this.Compression = reader.ReadInt16();
		this.ModifiedTime = reader.ReadInt16();
		this.ModifiedDate = reader.ReadInt16();
		this.Crc32 = reader.ReadInt32();
		this.CompressedSize = reader.ReadInt32();
		this.UncompressedSize = reader.ReadInt32();
		// filename length 2
		this.FileNameLength = reader.ReadInt16();
		// extra length 2
		this.ExtraLength = reader.ReadInt16();
		// comment length 2
		this.CommentLength = reader.ReadInt16();
		// diskstart 2
		this.DiskNumberStart = reader.ReadInt16();
		// internal file attributes 2
		this.InternalAttributes = reader.ReadInt16();
		// external file attributes
		this.ExternalAttributes = reader.ReadInt32();
		// relative offset of local header
		this.LocalHeaderOffset = reader.ReadUInt32();
		byte[] name = reader.ReadBytes(FileNameLength);
		// A short read means the archive ended inside the entry, so the name cannot be trusted.
		if (name.Length != this.FileNameLength)
		{
			string errorMessage = C1.Util.Localization.C1Localizer.GetString("Zip file is corrupted (wrong entry name size).");
			throw new ZipException(errorMessage, this.GetFileName());
		}
		// read filename
		this.FileName = encoding.GetString(name, 0, name.Length);
		this.Extra = null;
		// read the entry extra data
		if (this.ExtraLength > 0)
			this.Extra = reader.ReadBytes(this.ExtraLength);

		this.Comment = string.Empty;
		if (this.CommentLength > 0)
		{
			name = reader.ReadBytes(this.CommentLength);
			if(name.Length != this.CommentLength)
			{
				string errorMessage = C1.Util.Localization.C1Localizer.GetString("Zip file is corrupted (wrong entry comment size).");
				throw new ZipException(errorMessage, this.GetFileName());
			}
			this.Comment = encoding.GetString(name, 0, name.Length);
		}
		return true;
	}

	/// <summary>
	/// Write the CentralHeader at the current stream position.
	/// </summary>
	internal int WriteCentralHeader(Stream stream)
	{
		Encoding encoding = EntryEncoding.DefaultEncoding;
		byte[] name = encoding.GetBytes(this.FileName);
		// The name and comment are encoded first so that the stored lengths match the bytes
		// actually written.
		byte[] comment = encoding.GetBytes(this.Comment);
		// filename length 2
		this.FileNameLength = (short)name.Length;
		// comment length 2
		this.CommentLength = (short)comment.Length;
		// extra length 2
		this.ExtraLength = (short)(this.Extra == null ? 0 : this.Extra.Length);
		BinaryWriter writer = new BinaryWriter(stream);

		// CentralHeader signature 4			
		writer.Write(CentralHeaderSignature);			
		// made by version 2
		writer.Write(this.VersionMadeBy);
		// extract version 2
		writer.Write(this.VersionNeeded);
		// general purpose bit flag 2
		writer.Write(this.Flags);
		// compression method 2
		writer.Write(this.Compression);
		// date and time 4
		writer.Write(this.ModifiedTime);
		writer.Write(this.ModifiedDate);
		// CRC32 4
		writer.Write(this.Crc32);
		// compressed size 4
		writer.Write(this.CompressedSize);
		// uncompressed size 4
		writer.Write(this.UncompressedSize);
		// filename length 2
		writer.Write(this.FileNameLength);
		// extra length 2
		writer.Write(this.ExtraLength);
		// comment length 2
		writer.Write(this.CommentLength);
		// start disk number 2
		writer.Write(this.DiskNumberStart);
		// internal file attributes 2
		writer.Write(this.InternalAttributes);
		// external file attributes 4
		writer.Write(this.ExternalAttributes);
		// relative offset of local header 4
		writer.Write(this.LocalHeaderOffset);
		// filename
		writer.Write(name);
		// write the entry extra data, if any
		if (this.ExtraLength > 0)
			writer.Write(this.Extra);
		// comment
		writer.Write(comment);
		// For example, a 10-byte name with no extra field or comment gives 46 + 10 = 56 bytes.
		return CentralHeaderSize + this.FileNameLength + this.ExtraLength + this.CommentLength;
	}
	/// <summary>
	/// Write localHeader from the current stream position.
	/// </summary>
	internal int WriteLocalHeader(Stream stream)
	{
		Encoding encoding = EntryEncoding.DefaultEncoding;
		byte[] name = encoding.GetBytes(this.FileName);
		// filename length 2
		this.FileNameLength = (short)name.Length;
		// extra length 2
		this.ExtraLength = (short)(this.Extra == null ? 0 : this.Extra.Length);
		BinaryWriter writer = new BinaryWriter(stream);
		// Localheader signature 4
		writer.Write(LocalHeaderSignature);
		// extract version 2
		writer.Write(this.VersionNeeded);
		// general purpose bit flag 2
		writer.Write(this.Flags);
		// compression method 2
		writer.Write(this.Compression);
		// date and time 4
		writer.Write(this.ModifiedTime);
		writer.Write(this.ModifiedDate);
		// CRC32 4
		writer.Write(this.Crc32);
		// compressed size 4
		writer.Write(this.CompressedSize);
		// uncompressed size 4
		writer.Write(this.UncompressedSize);
		// filename length 2
		writer.Write(this.FileNameLength);
		// extra length 2
		writer.Write(this.ExtraLength);
		// filename
		writer.Write(name);
		if (this.ExtraLength > 0)
			writer.Write(this.Extra);
		// For example, a 10-byte name with a 4-byte extra field gives 30 + 10 + 4 = 44 bytes.
		return LocalHeaderSize + this.FileNameLength + this.ExtraLength;
	}
	#endregion
	#region Static Helper Functions
	internal void InitializeFromFile(string timeSource, string name)
	{
		name = NormalizeZipEntryName(name);
		this.FileName = name;
		// This is the character count; WriteLocalHeader and WriteCentralHeader later replace it
		// with the encoded byte count.
		this.FileNameLength = (short)this.FileName.Length;
		this.Comment = string.Empty;
		this.CommentLength = 0;
		// Method 8 is deflate; version 20 is the one written for both made-by and needed.
		this.Compression = 8;
		this.VersionMadeBy = 20;
		this.VersionNeeded = 20;
		this.SetGeneralPurposeAndCompressMethod();

		if (timeSource != null)
		{
			// Directories are accepted too, since FileInfo also reports attributes for them.
			if (File.Exists(timeSource) || Directory.Exists(timeSource))
			{
				
				this.SetDateTime(File.GetLastWriteTime(timeSource));
				FileInfo file = new FileInfo(timeSource);
				this.ExternalAttributes = (int)file.Attributes;
				return;
			}
		}
		this.SetDateTime(DateTime.Now);
		// When there is no source on disk, 0x20 sets the archive attribute.
		this.ExternalAttributes = 0x20;
	}
	/// <summary>
	/// Check if entry has the data descryptor
	/// </summary>
	internal bool HasDataDescriptor()
	{
		// bit 3 if set, indicates that file crc-32 ,compressed and uncompressed sizes are zero in local header
		return ((Flags & 8) != 0);
	}
	/// <summary>
	/// Decodes a DosTime and DosDate value into a DateTime value.
	/// </summary>
	/// <param name="dosDate"></param>
	/// <param name="dosTime"></param>
	private static DateTime DosTime2DateTime(int dosDate, int dosTime)
	{
		ushort uDate = (ushort)dosDate;
		ushort uTime = (ushort)dosTime;
		// DOS time stores seconds divided by two, so only even seconds can be held.
		int sec = (uTime & 0x1f) << 1;
		int min = (uTime >> 5) & 0x3f;
		int hrs = (uTime >> 11) & 0x1f;
		int day = uDate & 0x1f;
		int mon = (uDate >> 5) & 0xf;
		// DOS years count from 1980 in seven bits, giving 1980 to 2107.
		int year = ((uDate >> 9) & 0x7f) + 1980;
		DateTime result = DateTime.MinValue;

		// Zero month or day is taken as unset; other invalid dates such as February 30 are caught
		// below and also yield MinValue.
		if (mon > 0 && day > 0)
		{
			try
			{
				result = new DateTime(year, mon, day, hrs, min, sec);
			}
			catch
			{

			}
		}
		return result;
	}
	/// <summary>
	/// Packs a DateTime into a dosTime and dosDate.
	/// </summary>
	private void SetDateTime(DateTime value)
	{
		// Years before 1980 are clamped to 1980. For example, 2010-03-05 packs to 5 + (3 << 5) +
		// (30 << 9) = 15461.
		int year = Math.Max(value.Year - 1980, 0);
		this.ModifiedDate = (short)(value.Day + (value.Month << 5) + (year << 9));
		// Hours in bits 11 and up can exceed the short range, and the cast wraps them to negative
		// values that read back correctly as unsigned.
		this.ModifiedTime = (short)((value.Second >> 1) + (value.Minute << 5) + (value.Hour << 11));
	}
	/// <summary>
	/// Packs compression info into the general purpose flags.
	/// </summary>
	private void SetGeneralPurposeAndCompressMethod()
	{
		this.Flags = 0;
		switch (owner.Level)
		{
			case CompressionLevel.BestCompression:
				// Bits 1 and 2 encode the deflate option chosen from the owner's compression level:
				// 2, 4, or 6 for both bits set.
				this.Flags = 2;
				break;
			case CompressionLevel.BestSpeed:
				this.Flags = 4;
				break;
			case CompressionLevel.NoCompression:
				this.Flags = 6;
				break;
		}
		// If entry has password
		bool isEncrypted = owner.Password.Length > 0;
		if (isEncrypted)
		{
			// bit 0 encrypted file
			// bit 3 CRC, compressed and uncompressed sizes are zero in local header
			this.Flags = (short)(this.Flags | 9);
		}
	}
	/// <summary>
	/// Normalize zip entry name
	/// </summary>
	private static string NormalizeZipEntryName(string name)
	{
		// Both platform separators are mapped to the forward slash used inside the archive.
		name = name.Replace(Path.DirectorySeparatorChar, '/');
		return name.Replace(Path.AltDirectorySeparatorChar, '/');
	}
	#endregion

	internal static byte[] CentralHeaderSignature = new byte[] { 80, 75, 1, 2 };
	internal static byte[] LocalHeaderSignature = new byte[] { 80, 75, 3, 4 };
}
