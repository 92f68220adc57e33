using System;
using System.IO;
using System.IO.Compression;

/// <summary>
/// Collects the data of a new entry (in memory, or in a temporary file in the zip's TempFolder)
/// and, when closed, deflates it, encrypts it when the zip has a password, appends it to the zip
/// file and rewrites the central directory. After Cancel, closing adds nothing.
/// </summary>
internal class TempFileStream : Stream
{
	private DictionaryFile _zip;
	private string _sourcePath;
	private string _name;
	private Stream _data;
	private string _tempFile;
	private bool _canceled;

	internal TempFileStream(DictionaryFile zip, string sourcePath, string name, bool inMemory)
	{
		_zip = zip;
		_sourcePath = sourcePath;
		_name = name;
		if (inMemory)
		{
			_data = new MemoryStream();
		}
		else
		{
			string folder = zip.TempFolder != null ? zip.TempFolder : Path.GetTempPath();
			_tempFile = Path.Combine(folder, Path.GetRandomFileName());
			_data = new FileStream(_tempFile, FileMode.Create, FileAccess.ReadWrite);
		}
	}

	internal void Cancel()
	{
		_canceled = true;
	}

	public override bool CanRead { get { return false; } }
	public override bool CanSeek { get { return false; } }
	public override bool CanWrite { get { return true; } }
	public override long Length { get { return _data.Length; } }
	public override long Position { get { return _data.Position; } set { throw new NotSupportedException(); } }
	public override void Flush() { }
	public override int Read(byte[] buffer, int offset, int count) { throw new NotSupportedException(); }
	public override long Seek(long offset, SeekOrigin origin) { throw new NotSupportedException(); }
	public override void SetLength(long value) { throw new NotSupportedException(); }

	public override void Write(byte[] buffer, int offset, int count)
	{
		_data.Write(buffer, offset, count);
	}

	public override void Close()
	{
		if (_data == null)
			return;
		try
		{
			if (!_canceled)
				AddEntry();
		}
		finally
		{
			_data.Close();
			_data = null;
			if (_tempFile != null)
				File.Delete(_tempFile);
			base.Close();
		}
	}

	private void AddEntry()
	{
		ZipEntry entry = new ZipEntry(_zip);
		entry.InitializeFromFile(_sourcePath, _name);
		entry.UncompressedSize = (int)_data.Length;

		// Deflated into memory first, so the sizes and CRC are known before the local header.
		_data.Position = 0;
		long crc = 0;
		MemoryStream packed = new MemoryStream();
		using (DeflateStream deflate = new DeflateStream(packed, CompressionMode.Compress, true))
		{
			byte[] buffer = new byte[DictionaryFile.BufferSize];
			Crc32Checksum checksum = new Crc32Checksum();
			int read;
			while ((read = _data.Read(buffer, 0, buffer.Length)) > 0)
			{
				crc = checksum.ComputeChecksum(crc, buffer, 0, read);
				deflate.Write(buffer, 0, read);
			}
		}
		entry.Crc32 = (int)crc;
		byte[] data = packed.ToArray();
		entry.CompressedSize = data.Length + (entry.IsEncrypted() ? ZipCryptoStream.HeaderLength : 0);

		Stream stream = null;
		try
		{
			stream = _zip.OpenFile(_zip.FileName);
			// The new entry takes the place of the old central directory, which is written again
			// after it.
			stream.SetLength(_zip.StartOffset + _zip.CentralDirOffset);
			stream.Position = stream.Length;
			entry.LocalHeaderOffset = (uint)(stream.Position - _zip.StartOffset);
			entry.WriteLocalHeader(stream);
			if (entry.IsEncrypted())
			{
				ZipCryptoStream crypto = new ZipCryptoStream(entry, stream);
				byte[] header = new byte[ZipCryptoStream.HeaderLength];
				// The entry has a data descriptor (flag bit 3), so the header checks against the
				// modification time instead of the CRC.
				crypto.WriteEncryptionHeader((long)(ushort)entry.ModifiedTime << 16, header);
				stream.Write(header, 0, header.Length);
				crypto.EncryptBuffer(data, 0, data.Length);
			}
			stream.Write(data, 0, data.Length);
			_zip.EntryList.Add(entry);
			_zip.WriteDirectory(stream);
		}
		finally
		{
			_zip.ReleaseStream(stream);
		}
	}
}
