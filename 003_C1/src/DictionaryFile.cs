using System;
using System.Collections;
using System.Globalization;
using System.IO;
using System.Text;

class DictionaryFile : IDisposable
{
	#region constants

	internal const int BufferSize = 32768;
	internal const int EndOfCentralDirLength = 22;
	internal const int Zip64LocatorLength = 20;
	internal const char PathSeparator = '/';

	internal static byte[] EndOfCentralDirSignature = new byte[] { 80, 75, 5, 6 };

	#endregion

	#region private members

	// End-of-central-dir footer
	internal ushort DiskNumber;
	internal ushort DiskWithCentralDir;
	internal ushort EntriesOnThisDisk;
	internal ushort TotalEntries;
	internal uint CentralDirSize;
	internal uint CentralDirOffset;
	internal uint StartOffset;
	internal short CommentLength;

	internal string ArchiveName;
	internal string CommentText;
	internal string PasswordText;

	internal ArrayList EntryList;
	internal bool ReadOnlyOverwriteFlag = false;
	internal bool HiddenOverwriteFlag = false;
	internal bool SystemOverwriteFlag = false;

	internal byte[] CopyBuffer;
	internal CompressionLevel Level;
	internal ZipEntryCollection EntryIndex;
	internal Stream ArchiveStream;
	internal int SizeThresholdValue;
	internal string TempFolderPath;

	#endregion

	#region initializers / finalizers

	public DictionaryFile()
	{
		Level = CompressionLevel.DefaultCompression;
		CommentText = string.Empty;
		ArchiveName = string.Empty;
		PasswordText = string.Empty;
		EntryList= new ArrayList();
		EntryIndex=new ZipEntryCollection(this);
		SizeThresholdValue = 512 * 1024;
		TempFolderPath = null;
		ArchiveStream=null;
		CopyBuffer=new byte[BufferSize];
	}

	/// <summary>
	/// Create an instance and open the file at a specified path.
	/// </summary>
	/// <param name="path">Path of the file to open (can be an empty string).</param>
	/// <param name="forceEmptyIfNotExist">Creates an empty Zip file at the path instead.</param>
	public DictionaryFile(string path, bool forceEmptyIfNotExist) : this()
	{
		// When true, an empty archive is written even if the file already exists.
		if(forceEmptyIfNotExist == true)
			Save(path);
		else
			Open(path);
	}

	/// <summary>
	/// Create an instance and open the file at a specified path.
	/// </summary>
	/// <param name="path">Path of the file to open (can be an empty string).</param>
	public DictionaryFile(string path) : this(path, false)
	{
	}

	/// <summary>
	/// Create an instance and read data from the specified 
	/// stream (in Streaming mode).
	/// </summary>
	/// <param name="stream">The stream to read data from.</param>
	/// <param name="forceEmpty">
	/// Writes an empty Zip file to the stream instead.
	/// </param>
	public DictionaryFile(Stream stream, bool forceEmpty) : this()
	{
		if(forceEmpty == true)
			Write(stream);
		else
			Read(stream);
	}

	/// <summary>
	/// Create an instance and read data from the specified 
	/// stream (in Streaming mode).
	/// </summary>
	/// <param name="stream">The stream to read data from.</param>
	public DictionaryFile(Stream stream) : this(stream, false)
	{
	}

	#endregion

	#region IDisposable interface

	/// <summary>
	/// Only the kept-open stream needs closing, because per-call streams are released after each
	/// operation.
	/// </summary>
	void IDisposable.Dispose ()
	{
		CloseStream();
	}

	#endregion

	#region public methods

	/// <summary>
	/// Open a Zip file at the specified path, creating an empty one if it does not exist.
	/// </summary>
	/// <param name="path">Path of the file to open (can be an empty string).</param>
	public void Open(string path)
	{
		// A missing path gets a new empty archive instead of an error.
		if(!File.Exists(path))
		{
			Save(path);
			return;
		}

		// Opened read-only only to load the directory and entries. The file is then released
		// unless ArchiveStream keeps one open.
		Stream stream = null;
		try
		{
			stream = OpenStream(path, true, true);
		}
		finally
		{
			ReleaseStream(stream);
		}
	}

	/// <summary>
	/// Create an empty Zip file at the specified path.
	/// </summary>
	/// <param name="path">Path of the file to create.</param>
	public void Save(string path)
	{
		// FileMode.Create replaces any existing file with an archive holding no entries.
		Reset();

		using(FileStream fs = new FileStream(path, FileMode.Create))
			WriteDirectory(fs);

		ArchiveName = path;
	}

	/// <summary>
	/// Open a Zip file from a stream.
	/// </summary>
	/// <param name="stream">The stream to read from.</param>
	public void Read(Stream stream)
	{
		Reset();
		CloseStream();

		// The directory is read before the stream is kept, so on failure ArchiveStream stays null.
		// Reset has cleared ArchiveName, so FileName is empty in stream mode.
		ReadCentralDirectory(stream, true);
		ArchiveStream = stream;
	}

	/// <summary>
	/// Create an empty Zip file in a stream.
	/// </summary>
	/// <param name="stream">The stream to work with.</param>
	public void Write(Stream stream)
	{
		Reset();
		CloseStream();

		WriteDirectory(stream);
		ArchiveStream = stream;
	}

	/// <summary>
	/// Reset to an empty instance.
	/// </summary>
	public void Reset()
	{
		DiskNumber = 0;
		DiskWithCentralDir = 0;
		EntriesOnThisDisk = 0;
		TotalEntries = 0;
		CentralDirSize = 0;
		CentralDirOffset = 0;
		StartOffset = 0;
		CommentLength = 0;

		ArchiveName = string.Empty;
		CommentText = string.Empty;
		PasswordText = string.Empty;
		EntryList.Clear();
	}

	/// <summary>
	/// Reload the Zip file. Useful if the file is updated by another application or thread.
	/// </summary>
	public void Refresh()
	{
		Open(ArchiveName);
	}

	public string FileName
	{
		get { return ArchiveName; }
	}

	public string Password
	{
		get { return PasswordText; }
		set { PasswordText = value != null ? value : string.Empty; }
	}

	/// <summary>
	/// Set the ZIP archive comment. This also makes any changes persistent.
	/// </summary>
	public string Comment
	{
		get { return CommentText; }
		set
		{
			Stream stream = null;
			try
			{
				stream = OpenFile(FileName);
				// Cuts off the old directory and footer so WriteDirectory can rewrite them with
				// the new comment. WriteCentralDirectory takes the current position as
				// CentralDirOffset, so writing must start at this truncation point.
				stream.SetLength(StartOffset + CentralDirOffset);

				if(value == null)
					value = string.Empty;

				CommentText = value;
				CommentLength = (short)CommentText.Length ;

				WriteDirectory(stream);
			}
			finally
			{
				ReleaseStream(stream);
			}
		}
	}

	public CompressionLevel CompressionLevel
	{
		get { return Level; }
		set { Level = value; }
	}

	public ZipEntryCollection Entries
	{
		get { return EntryIndex; }
	}

	/// <summary>
	/// Return if a file is a Zip file.
	/// </summary>
	/// <param name="filePath">Path of the file to check.</param>
	/// <returns>True if the path references a Zip file.</returns>
	public static bool IsZipFile(string filePath)
	{
		// Checked first because Open would create an empty archive at a missing path and report
		// true.
		if(!File.Exists(filePath))
			return false;

		try
		{
			DictionaryFile zipFile=new DictionaryFile();
			zipFile.Open(filePath);
			return true;
		}
		catch
		{
			return false;
		}
	}

	/// <summary>
	/// Return if a stream contains data of a Zip file.
	/// </summary>
	/// <param name="stream">Stream to check.</param>
	/// <returns>True if the stream contains a Zip file.</returns>
	public static bool IsZipStream(Stream stream)
	{
		// Anything shorter than the 22-byte footer cannot be a Zip.
		if(stream == null || stream.Length < EndOfCentralDirLength)
			return false;

		// The position is restored on both success and failure, so the caller's stream is left
		// where it was.
		long pos=stream.Position;
		try
		{
			DictionaryFile zipFile=new DictionaryFile();
			zipFile.Read(stream);
			return true;
		}
		catch
		{
			return false;
		}
		finally
		{
			stream.Position = pos;
		}
	}

	/// <summary>
	/// Set if the overwrite of read-only files is allowed.
	/// </summary>
	public bool AllowReadOnlyOverwrite
	{
		get { return ReadOnlyOverwriteFlag; }
		set { ReadOnlyOverwriteFlag = value; }
	}

	/// <summary>
	/// Set if the overwrite of hidden files is allowed.
	/// </summary>
	public bool AllowHiddenOverwrite
	{
		get { return HiddenOverwriteFlag; }
		set { HiddenOverwriteFlag = value; }
	}

	/// <summary>
	/// Set if the overwrite of system files is allowed.
	/// </summary>
	public bool AllowSystemOverwrite
	{
		get { return SystemOverwriteFlag; }
		set { SystemOverwriteFlag = value; }
	}

	/// <summary>
	/// Keep the Zip file open until CloseStream is called.
	/// </summary>
	public void ReopenFile()
	{
		CloseStream();
		// Keeps the file open, read/write when possible, until CloseStream. OpenFile also re-reads
		// the directory.
		ArchiveStream = OpenFile(FileName);
	}

	public void CloseStream()
	{
		if(ArchiveStream != null)
		{
			ArchiveStream.Close();
			ArchiveStream = null;
		}

	}

	/// <summary>
	/// Set the threshold (in bytes) to switch between buffered copy and disk copy.
	/// </summary>
	public int SizeThreshold 
	{
		get { return SizeThresholdValue; }
		set { SizeThresholdValue = value; }
	}

	/// <summary>
	/// Set the folder to be used for temporary files.
	/// </summary>
	public string TempFolder 
	{
		get { return TempFolderPath; }
		set { TempFolderPath = value; }
	}

	#endregion

	#region internal methods

	internal void AddFile(string path, string name)
	{
		if(File.Exists(path))
		{
			using(FileStream fs = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
				AddStream(fs, name);
		}
		else if(Directory.Exists(path))
		{
			Stream stream = CreateStream(path, name, true);
			stream.Close();
		}
		else
			throw new FileNotFoundException(string.Format("File not found: '{0}'.", path));
	}

	internal void AddStream(Stream stream, string name)
	{
		// Entry counts are stored as ushort and sizes as uint in the directory and footer.
		if(Entries.Count >= 65535)
			throw new ArgumentException("Number of entries exceeds the 64K Zip limit.");

		if(stream.Length > 4294967295L)
			throw new ArgumentException(string.Format("Entry '{0}' exceeds the 4G Zip size limit.", name));

		if((FileName == null || FileName.Length == 0) && ArchiveStream == null)
			throw new ArgumentException("Zip file is not open.");

		string sourcePath = null;
		FileStream fs = stream as FileStream;
		if(fs != null)
			sourcePath = fs.Name;

		// Streams below SizeThreshold (524288 bytes by default) are buffered in memory. Copying
		// starts at the stream's current position.
		bool inMemory = stream.Length < SizeThresholdValue;
		Stream entryStream = CreateStream(sourcePath, name, inMemory);
		long length = stream.Length - stream.Position;
		if(!CopyData(entryStream, stream, (uint)length, name))
		{
			TempFileStream temp = entryStream as TempFileStream;
			temp.Cancel();
		}
		entryStream.Close();
	}

	internal void RemoveEntry(ZipEntry entry)
	{
		RemoveEntryAt(EntryIndex.IndexOf(entry));
	}

	internal void RemoveEntryAt(int index)
	{
		if((FileName == null || FileName.Length == 0) && ArchiveStream == null)
			throw new ArgumentException("Zip file is not open.");

		if(index < 0 || index >= Entries.Count)
			throw new IndexOutOfRangeException("Invalid index or entry name.");

		Stream stream = null;
		try
		{
			stream = OpenFile(FileName);
			// Drops the old central directory and footer. RemoveEntryData then treats the stream
			// end as the end of entry data, and WriteDirectory appends the new directory where the
			// old one began.
			stream.SetLength(StartOffset + CentralDirOffset);

			int removed = RemoveEntryData(stream, index);
			EntryList.RemoveAt(index);

			ZipEntryCollection entries = Entries;
			// Entries after the removed one moved down by `removed` bytes, so their stored offsets
			// must follow.
			for(int i = index; i < entries.Count; i++)
				entries[i].LocalHeaderOffset -= (uint)removed;

			WriteDirectory(stream);
		}
		finally
		{
			ReleaseStream(stream);
		}
	}

	internal void RemoveEntries(int[] indexes)
	{
		// Cloned so that sorting leaves the caller's array untouched.
		int[] sorted = (int[])indexes.Clone();
		Array.Sort<int>(sorted);

		Stream stream = null;
		try
		{
			stream = OpenFile(FileName);
			stream.SetLength(StartOffset + CentralDirOffset);

			int last = -1;
			ZipEntryCollection entries = Entries;
			// Removes from the highest index down so that lower indexes still point at the same
			// entries. Sorting puts duplicates next to each other, so `last` skips repeats, and
			// out-of-range indexes are ignored.
			for(int i = sorted.Length - 1; i >= 0; i--)
			{
				int index = sorted[i];
				if(index < 0 || index >= entries.Count || index == last)
					continue;

				last = index;
				int removed = RemoveEntryData(stream, index);
				EntryList.RemoveAt(index);

				for(int j = index; j < entries.Count; j++)
					entries[j].LocalHeaderOffset -= (uint)removed;
			}

			WriteDirectory(stream);
		}
		finally
		{
			ReleaseStream(stream);
		}
	}

	internal void ExtractEntryAt(int index, string destination)
	{
		ExtractEntry(Entries[index], destination);
	}

	internal void ExtractEntry(ZipEntry entry, string destination)
	{
		string folder = Path.GetDirectoryName(destination);
		if(folder.Length > 0 && !Directory.Exists(folder))
			throw new DirectoryNotFoundException("Invalid destination folder: " + folder);

		// folder entries have no data to extract
		if((entry.ExternalAttributes & 16) != 0)
			return;

		// A destination with no file part is a folder, so the entry's own file name is used inside
		// it.
		if(Path.GetFileName(destination).Length == 0)
			destination = Path.Combine(folder, Path.GetFileName(entry.GetFileName()));

		if(File.Exists(destination))
		{
			FileInfo info = new FileInfo(destination);
			FileAttributes attributes = info.Attributes;
			bool readOnly = (attributes & FileAttributes.ReadOnly) != 0;
			bool hidden = (attributes & FileAttributes.Hidden) != 0;
			bool system = (attributes & FileAttributes.System) != 0;

			if(readOnly && !AllowReadOnlyOverwrite)
				throw new UnauthorizedAccessException("Cannot overwrite read-only file.");
			if(hidden && !AllowHiddenOverwrite)
				throw new UnauthorizedAccessException("Cannot overwrite hidden file.");
			if(system && !AllowSystemOverwrite)
				throw new UnauthorizedAccessException("Cannot overwrite system file.");

			// These attributes are cleared before opening with FileMode.Create, which cannot
			// replace a read-only or hidden file. A failure to change them is ignored and surfaces
			// when the file is opened.
			if(readOnly)
				attributes &= ~FileAttributes.ReadOnly;
			if(hidden)
				attributes &= ~FileAttributes.Hidden;
			if(system)
				attributes &= ~FileAttributes.System;

			if(info.Attributes != attributes)
			{
				try
				{
					info.Attributes = attributes;
				}
				catch
				{
				}
			}
		}

		Stream target = null;
		Stream source = null;
		try
		{
			target = new FileStream(destination, FileMode.Create, FileAccess.Write);
			source = OpenEntryStream(entry);
			if(!CopyData(target, source, (uint)entry.GetUncompressedSize(), destination))
			{
				target.Close();
				File.Delete(destination);
			}
		}
		finally
		{
			if(source != null)
				source.Close();
			if(target != null)
				target.Close();
		}

		if(File.Exists(destination))
		{
			FileInfo extracted = new FileInfo(destination);
			// The time is set before the entry's attributes, since a restored read-only attribute
			// could block changing it. Failures leave the extracted data in place.
			if(entry.GetLastModified() != DateTime.MinValue)
			{
				try
				{
					extracted.LastWriteTime = entry.GetLastModified();
				}
				catch
				{
				}
			}
			if(extracted.Attributes != entry.GetAttributes())
			{
				try
				{
					extracted.Attributes = entry.GetAttributes();
				}
				catch
				{
				}
			}
		}
	}

	internal void RenameEntry(string name, string comment)
	{
		if(comment == null)
			comment = string.Empty;

		Stream stream = null;
		try
		{
			stream = OpenFile(FileName);
			ZipEntry entry = Entries[name];
			if(entry == null)
				throw new IndexOutOfRangeException(string.Format("Cannot find entry '{0}'.", name));

			entry.Comment = comment;
			entry.CommentLength = (short)comment.Length;
			stream.SetLength(StartOffset + CentralDirOffset);
			WriteDirectory(stream);
		}
		finally
		{
			ReleaseStream(stream);
		}
	}

	/// <summary>
	/// Renames an entry: its data is read out, the entry removed and the data added again under
	/// the new name.
	/// </summary>
	internal void Modify(string name, string newName)
	{
		ZipEntry entry = Entries[name];
		if(entry == null)
			throw new IndexOutOfRangeException(string.Format("Cannot find entry '{0}'.", name));

		MemoryStream data = new MemoryStream();
		using(Stream source = OpenEntryStream(entry))
			CopyStream(data, source, (uint)entry.GetUncompressedSize());
		RemoveEntry(entry);
		data.Position = 0;
		AddStream(data, newName);
	}

	/// <summary>
	/// Opens an entry for reading, or with create a stream that adds a new entry when closed.
	/// </summary>
	internal Stream OpenEntry(string name, bool create)
	{
		if(create)
			return CreateEntryStream(name, true);
		ZipEntry entry = Entries[name];
		if(entry == null)
			throw new IndexOutOfRangeException(string.Format("Cannot find entry '{0}'.", name));
		return OpenEntryStream(entry);
	}

	internal Stream CreateEntryStream(string name, bool inMemory)
	{
		return CreateStream(null, name, inMemory);
	}

	internal Stream CreateStream(string sourcePath, string name, bool inMemory)
	{
		return new TempFileStream(this, sourcePath, name, inMemory);
	}

	internal static bool MatchSignature(byte[] buffer, byte[] signature, int offset)
	{
		for(int i = 0; i < signature.Length; i++)
		{
			if(buffer[offset + i] != signature[i])
				return false;
		}
		return true;
	}

	internal Stream OpenFile(string path)
	{
		return OpenStream(path, false, true);
	}

	/// <summary>
	/// A kept-open ArchiveStream is returned as is, ignoring path and without re-reading the
	/// directory. Otherwise it tries exclusive read/write first, then read-only sharing read, then
	/// read-only sharing read/write. On a directory read failure the file is closed before
	/// rethrowing.
	/// </summary>
	internal Stream OpenStream(string path, bool readOnly, bool readEntries)
	{
		if(ArchiveStream != null)
			return ArchiveStream;

		Stream stream = null;
		if(!readOnly)
		{
			try
			{
				stream = new FileStream(path, FileMode.Open, FileAccess.ReadWrite, FileShare.None);
			}
			catch
			{
			}
		}

		if(stream == null)
		{
			try
			{
				stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read);
			}
			catch
			{
				stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
			}
		}

		try
		{
			ReadCentralDirectory(stream, readEntries);
		}
		catch
		{
			stream.Close();
			throw;
		}
		ArchiveName = path;
		return stream;
	}

	internal Stream ReadCentralDirectory(Stream stream, bool readEntries)
	{
		long position = FindEndOfCentralDir(stream);
		stream.Seek(position, SeekOrigin.Begin);

		BinaryReader reader = new BinaryReader(stream);
		byte[] signature = reader.ReadBytes(EndOfCentralDirSignature.Length);
		if(signature.Length != EndOfCentralDirSignature.Length || !MatchSignature(signature, EndOfCentralDirSignature, 0))
			throw new ZipException("This is not a Zip file (wrong signature).", FileName);

		DiskNumber = reader.ReadUInt16();
		DiskWithCentralDir = reader.ReadUInt16();
		EntriesOnThisDisk = reader.ReadUInt16();
		TotalEntries = reader.ReadUInt16();
		CentralDirSize = reader.ReadUInt32();
		CentralDirOffset = reader.ReadUInt32();
		CommentLength = reader.ReadInt16();

		Encoding encoding = EntryEncoding.DefaultEncoding;
		CommentText = string.Empty;
		// A negative CommentLength skips reading the comment.
		if(CommentLength > 0)
		{
			byte[] comment = reader.ReadBytes(CommentLength);
			if(comment.Length != CommentLength)
				throw new ZipException("Zip file is corrupted (wrong comment size).", FileName);
			CommentText = encoding.GetString(comment, 0, comment.Length);
		}

		// Checked after the comment is read, so the reader sits past the footer.
		if(DiskNumber != 0 || DiskWithCentralDir != 0 || EntriesOnThisDisk != TotalEntries)
			throw new NotSupportedException("Disk spanning not supported.");

		// Each central header is at least 46 fixed bytes, so a smaller directory cannot hold
		// TotalEntries headers.
		if(CentralDirSize < TotalEntries * ZipEntry.CentralHeaderSize)
			throw new ZipException("Zip file is corrupted (wrong header size).", FileName);

		// Any bytes before the first entry would make this non-zero. Such archives are rejected
		// rather than read with shifted offsets.
		StartOffset = (uint)(position - CentralDirSize - CentralDirOffset);
		if(StartOffset != 0)
			throw new ZipException("Zip file format unrecognized (bytesBeforeZip != 0).", FileName);

		if(readEntries)
			ReadEntries(stream);

		return stream;
	}

	/// <summary>
	/// Pair every OpenStream/OpenFile with this. It closes only streams opened per call and never
	/// the kept-open ArchiveStream.
	/// </summary>
	internal void ReleaseStream(Stream stream)
	{
		if(ArchiveStream == null && stream != null)
			stream.Close();
	}

	internal void WriteDirectory(Stream stream)
	{
		WriteCentralDirectory(stream);
		WriteEndOfCentralDir(stream);
	}

	/// <summary>
	/// Uses the shared CopyBuffer, so two copies on one instance must not run at once. It stops
	/// early if the source ends before count bytes.
	/// </summary>
	internal bool CopyData(Stream target, Stream source, uint count, string name)
	{
		while(count > 0)
		{
			int size = (int)Math.Min((long)CopyBuffer.Length, (long)count);
			int read = source.Read(CopyBuffer, 0, size);
			if(read == 0)
				break;
			target.Write(CopyBuffer, 0, read);
			count -= (uint)read;
		}
		target.Flush();
		return true;
	}

	internal static void CopyStream(Stream target, Stream source, uint count)
	{
		byte[] buffer = new byte[BufferSize];
		while(count > 0)
		{
			int size = (int)Math.Min((long)buffer.Length, (long)count);
			int read = source.Read(buffer, 0, size);
			if(read == 0)
				break;
			target.Write(buffer, 0, read);
			count -= (uint)read;
		}
		target.Flush();
	}

	internal Stream OpenEntryStream(ZipEntry entry)
	{
		DecompressionStream decompressor = null;
		Stream stream = null;
		try
		{
			stream = OpenStream(FileName, true, false);
			entry.ReadLocalHeader(stream);
			// Entry data starts after the 30-byte fixed local header, the name and the extra
			// field.
			stream.Position = StartOffset + entry.LocalHeaderOffset + ZipEntry.LocalHeaderSize + entry.FileNameLength + entry.ExtraLength;

			if(entry.IsEncrypted())
			{
				if(PasswordText == null || PasswordText.Length == 0)
					throw new ZipException("Password not set: can't decrypt data.");

				ZipCryptoStream crypto = new ZipCryptoStream(entry, stream);
				if(!crypto.CheckPassword())
					throw new ZipException("Invalid password: can't decrypt data.");

				// The 12-byte encryption header read by CheckPassword is part of the compressed
				// size but not of the compressed data.
				int size = entry.GetCompressedSize() - ZipCryptoStream.HeaderLength;
				decompressor = new DecompressionStream(crypto, true, size, (int)entry.Compression);
			}
			else
				decompressor = new DecompressionStream(stream, true, entry.GetCompressedSize(), (int)entry.Compression);
		}
		catch(Exception ex)
		{
			ReleaseStream(stream);
			if(decompressor != null)
				decompressor.Close();
			throw new ZipException("Error extracting entry from Zip file.", entry.GetFileName(), ex);
		}

		// With no kept-open ArchiveStream, closing the returned stream must also close the file
		// opened here. A kept-open ArchiveStream has to stay open for later operations.
		if(decompressor != null && ArchiveStream == null)
			decompressor.SetOwnsStream(true);

		return decompressor;
	}

	internal bool TestEntry(ZipEntry entry)
	{
		if(!entry.IsEncrypted())
			return true;

		bool valid = true;
		Stream stream = null;
		try
		{
			stream = OpenStream(FileName, true, false);
			entry.ReadLocalHeader(stream);
			stream.Position = StartOffset + entry.LocalHeaderOffset + ZipEntry.LocalHeaderSize + entry.FileNameLength + entry.ExtraLength;

			ZipCryptoStream crypto = new ZipCryptoStream(entry, stream);
			valid = crypto.CheckPassword();
		}
		finally
		{
			ReleaseStream(stream);
		}
		return valid;
	}

	#endregion

	#region private methods

	private void ReadEntries(Stream stream)
	{
		EntryList.Clear();
		stream.Seek(CentralDirOffset + StartOffset, SeekOrigin.Begin);

		// Central headers are read one after another, starting at the directory offset.
		for(int i = 0; i < TotalEntries; i++)
		{
			ZipEntry entry = new ZipEntry(this);
			if(!entry.ReadCentralHeader(stream))
				throw new ZipException("Zip file is corrupted (wrong entry headers).", FileName);
			EntryList.Add(entry);
		}
	}

	private void WriteCentralDirectory(Stream stream)
	{
		ZipEntryCollection entries = Entries;
		TotalEntries = (ushort)entries.Count;
		EntriesOnThisDisk = TotalEntries;
		// The directory goes wherever the stream is now, and this position is recorded in the
		// footer.
		CentralDirOffset = (uint)(stream.Position - StartOffset);
		CentralDirSize = 0;

		if(TotalEntries == 0)
			return;

		for(int i = 0; i < entries.Count; i++)
			CentralDirSize += (uint)entries[i].WriteCentralHeader(stream);
	}

	private void WriteEndOfCentralDir(Stream stream)
	{
		Encoding encoding = EntryEncoding.DefaultEncoding;
		byte[] comment = encoding.GetBytes(CommentText);

		BinaryWriter writer = new BinaryWriter(stream);
		writer.Write(EndOfCentralDirSignature);
		writer.Write(DiskNumber);
		writer.Write(DiskWithCentralDir);
		writer.Write(EntriesOnThisDisk);
		writer.Write(TotalEntries);
		writer.Write(CentralDirSize);
		writer.Write(CentralDirOffset);
		// The footer stores the encoded byte length of the comment, not its character count.
		writer.Write((short)comment.Length);
		writer.Write(comment);
	}

	/// <summary>
	/// Shifts everything after the entry down over its local header and data, then shrinks the
	/// stream. It returns the bytes removed, which is 0 for the last entry because truncating is
	/// enough there. This assumes list order matches file order: entry index's data ends where
	/// entry index+1's header begins, and the last entry's data ends at stream.Length. Callers must
	/// therefore cut the old directory off first.
	/// </summary>
	private int RemoveEntryData(Stream stream, int index)
	{
		ZipEntryCollection entries = Entries;
		if(index == entries.Count - 1)
		{
			stream.SetLength(entries[index].LocalHeaderOffset + StartOffset);
			return 0;
		}

		long start = entries[index].LocalHeaderOffset + StartOffset;
		long next = entries[index + 1].LocalHeaderOffset + StartOffset;
		long chunk = stream.Length - next;
		long total = chunk;
		long moved = 0;
		int read = 0;
		byte[] buffer = CopyBuffer;
		if(chunk > buffer.Length)
			chunk = buffer.Length;

		// The copy runs forward and is safe because start < next, so reads stay ahead of writes.
		// With start 100, next 250 and length 1000, the 750 bytes from 250 move to 100 and the
		// length becomes 850.
		do
		{
			stream.Seek(next + moved, SeekOrigin.Begin);
			read = stream.Read(buffer, 0, (int)chunk);
			if(read > 0)
			{
				stream.Seek(start + moved, SeekOrigin.Begin);
				stream.Write(buffer, 0, read);
			}
			moved += read;
		}
		while(read == chunk);

		if(total != moved)
			throw new IOException("Error writing data to Zip file (file may be corrupted).");

		uint removed = (uint)(next - start);
		stream.SetLength(stream.Length - removed);
		return (int)removed;
	}

	/// <summary>
	/// Scans backwards from the end in 32768-byte chunks for the last end-of-central-dir signature.
	/// The search reaches back at most 65557 bytes, which is the 22-byte footer plus a 65535-byte
	/// comment. An empty or too-short stream ends in the ZipException.
	/// </summary>
	private static long FindEndOfCentralDir(Stream stream)
	{
		// footer plus the longest possible comment
		long maxBack = 65557;
		long length = stream.Length;
		if(maxBack > length)
			maxBack = length;

		long back = 0;
		long scanned = 0;
		byte[] buffer = new byte[BufferSize];
		while(back < maxBack)
		{
			back = scanned + BufferSize;
			if(back > maxBack)
				back = maxBack;

			int count = (int)(back - scanned);
			stream.Seek(-back, SeekOrigin.End);
			if(stream.Read(buffer, 0, count) != count)
				throw new IOException("Error reading data from Zip file (file may be corrupted).");

			for(int i = count - 4; i >= 0; i--)
			{
				if(MatchSignature(buffer, EndOfCentralDirSignature, i))
					return length - (back - i);
			}
			// Consecutive chunks overlap by 3 bytes, so a signature that straddles a chunk
			// boundary is still found. For example, the first chunk covers end-32768..end and the
			// second covers end-65533..end-32765.
			scanned += count - 3;
		}
		throw new ZipException("Central dir not found.");
	}

	#endregion
}

/// <summary>
/// ZIP character encoding support class.
/// ZIP format specifies no character encoding, so the OEM code page of the current culture is used.
/// If it is not available, the system default encoding is used.
/// </summary>
internal class EntryEncoding
{
	private static Encoding _default_encoding = null;

	private EntryEncoding()
	{
	}

	internal static Encoding DefaultEncoding
	{
		get
		{
			// The encoding is chosen once and cached. It falls back to Encoding.Default if the OEM
			// code page of the current culture has no encoding.
			if (_default_encoding == null)
			{
				_default_encoding = System.Text.Encoding.Default;
				try
				{
					int oemcp = CultureInfo.CurrentCulture.TextInfo.OEMCodePage;
					_default_encoding = Encoding.GetEncoding(oemcp);
				}
				catch
				{
					// keep the system default encoding
				}
			}
			return _default_encoding;
		}
	}
}

/// <summary>
/// Represents an exception thrown when a Zip file cannot be read.
/// </summary>
internal class ZipException : IOException
{
	public ZipException(string msg):base(msg)
	{
	}

	public ZipException(string message, string path):base(message)
	{
	}

	public ZipException(string message, string path, Exception innerException):
		base(message, innerException)
	{
	}
}
