using System;
using System.IO;
using System.Security.Cryptography;

/// <summary>
/// Class implements simple encrypt/decrypt functionality
/// for along with PKWARE Data Compression Library.
/// </summary>
internal class ZipCryptoStream : Stream
{
	#region Fields
	/// <summary>
	/// All reads and writes go straight through to this stream; position, length and seeking are
	/// those of the base stream.
	/// </summary>
	private Stream _BaseStream;
	private ZipEntry _headerInfo;

	internal const int HeaderLength = 12;
	private DictionaryFile _zip;

	/// <summary>
	/// Three 32-bit key registers, reset from the password by InitKeys before any header is read or
	/// written.
	/// </summary>
	private uint[] _keys;
	private string _password;

	private long _CRC_32;
	private IChecksumCalculator _crc;
	#endregion

	#region Construction
	internal ZipCryptoStream(ZipEntry headerInfo, Stream stream)
	{
		_keys = new uint[3];
		_BaseStream = stream;
		_headerInfo = headerInfo;
		_zip = headerInfo.owner;
		_password = _zip.PasswordText;
		_crc = new Crc32Checksum();
	}
	#endregion

	#region Stream Overrides
	/// <summary>
	/// Overridden: Gets a value indicating whether the base stream supports reading.
	/// </summary>
	public override bool CanRead { get { return _BaseStream.CanRead; } }
	/// <summary>
	/// Overridden: Gets a value indicating whether the base stream supports writing.
	/// </summary>
	public override bool CanWrite { get { return _BaseStream.CanWrite; } }
	/// <summary>
	/// Overridden: Gets a value indicating whether the base stream supports seeking.
	/// </summary>
	public override bool CanSeek { get { return _BaseStream.CanSeek; } }
	/// <summary>
	/// Overridden: Gets the length of the base stream.
	/// </summary>
	public override long Length { get { return _BaseStream.Length; } }

	/// <summary>
	/// Implemented by forwarding calls to the base stream's Position property.
	/// </summary> 
	public override long Position
	{
		get { return _BaseStream.Position; }
		set { _BaseStream.Position = value; }
	}
	/// <summary>
	/// Overridden: Seek the base stream.
	/// </summary> 
	public override long Seek(long offset, SeekOrigin origin)
	{
		return _BaseStream.Seek(offset, origin);
	}
	/// <summary>
	/// Overridden: Sets the base stream length.
	/// </summary> 
	public override void SetLength(long value) { _BaseStream.SetLength(value); }
	/// <summary>
	/// Overridden: Flushes the base stream.
	/// </summary> 
	public override void Flush() { _BaseStream.Flush(); }
	/// <summary>
	/// Overridden: Closes the base stream.
	/// </summary> 
	public override void Close() { _BaseStream.Close(); }
	/// <summary>
	/// Overridden: Read length bytes of the content of the stream decrypt if
	/// needed and return readed bytes.
	/// </summary>
	public override int Read(byte[] buffer, int offset, int length)
	{
		// Only the bytes actually read are decrypted, so a short read leaves the key state
		// matching the bytes consumed.
		length = _BaseStream.Read(buffer, offset, length);
		for (int i = 0; i < length; i++)
		{
			buffer[offset + i] = Decrypt(buffer[offset + i]);
		}
		return length;
	}
	/// <summary>
	/// Overridden: Write length bytes to the content of the stream and
	/// encrypt if needed.
	/// </summary>
	public override void Write(byte[] buffer, int offset, int length)
	{
		// Encrypts in place, so the caller's buffer holds ciphertext afterwards, and the checksum
		// on the next line is taken over the encrypted bytes.
		EncryptBuffer(buffer, offset, length);
		_CRC_32 = _crc.ComputeChecksum(_CRC_32, buffer, offset, length);
		_BaseStream.Write(buffer, offset, length);
	}
	#endregion
	#region Methods

	/// <summary>
	/// Test password
	/// </summary>
	internal bool CheckPassword()
	{
		// Keys must be reset from the password before the check bytes are read, because every
		// decrypted byte advances the key state.
		InitKeys();
		return ReadCheckBytes();
	}
	/// <summary>
	/// Decrypt buffer.
	/// </summary>
	internal void DecryptBuffer(byte[] buffer, int length)
	{
		for (int i = 0; i < length; i++)
		{
			buffer[i] = Decrypt(buffer[i]);
		}
	}
	/// <summary>
	/// Encrypt byte with current key.
	/// </summary>
	internal byte EncryptByte(byte cipherByte)
	{
		byte key = FetchKey();
		// The keys are advanced with the plaintext byte, as Decrypt does after recovering it, so
		// both directions stay in step.
		this.UpdateKeys((char)cipherByte);
		cipherByte ^= key;
		return cipherByte;
	}
	/// <summary>
	/// Encrypt buffer.
	/// </summary>
	internal void EncryptBuffer(byte[] buffer, int index, int length)
	{
		for (int i = 0; i < length; i++)
		{
			buffer[index + i] = EncryptByte(buffer[index + i]);
		}
	}
	/// <summary>
	/// Fill encryption header
	/// </summary>
	internal void WriteEncryptionHeader(long CRC_32, byte[] buffer)
	{
		InitKeys();
		byte cipherByte;
		RandomNumberGenerator rnd = RandomNumberGenerator.Create();
		byte[] randomBytes = new byte[4];
		// The first ten header bytes are random; the last two carry the high bytes of the CRC so
		// that a reader can test the password.
		for (int i = 0; i < HeaderLength - 2; i++)
		{
			rnd.GetBytes(randomBytes);
			// Masking the sign bit keeps the value non-negative, so the right shift brings in no
			// sign bits.
			int rand = BitConverter.ToInt32(randomBytes, 0) & int.MaxValue;
			cipherByte = (byte)(rand >> 6);
			// A zero taken from bits 6 to 13 is replaced by the low byte of the same value.
			if (cipherByte == 0)
			{
				cipherByte = (byte)rand;
			}
			buffer[i] = EncryptByte(cipherByte);
		}
		// Byte 10 carries bits 16 to 23 of the CRC and byte 11 carries bits 24 to 31;
		// ReadCheckBytes compares only the last one.
		cipherByte = (byte)((CRC_32 & 0x00FF0000) >> 16);
		buffer[HeaderLength - 2] = EncryptByte(cipherByte);

		cipherByte = (byte)((CRC_32 & 0xFF000000) >> 24);
		buffer[HeaderLength - 1] = EncryptByte(cipherByte);
	}
	/// <summary>
	/// Initialize encoder/decoder.
	/// </summary>
	private void InitKeys()
	{
		_keys[0] = 0x12345678;
		_keys[1] = 0x23456789;
		_keys[2] = 0x34567890;
		// Every password character advances the keys, so an empty password leaves the three
		// initial constants unchanged.
		foreach (char ch in _password)
		{
			UpdateKeys(ch);
		}
	}
	/// <summary>
	/// Update encoder/decoder keys.
	/// </summary>
	private void UpdateKeys(char ch)
	{
		_keys[0] = Crc32(_keys[0], ch);
		// Unsigned arithmetic wraps modulo 2^32, which the key schedule relies on; only the low
		// byte of key 0 is added.
		_keys[1] = (_keys[1] + (byte)(_keys[0])) * 134775813 + 1;
		ch = (char)(_keys[1] >> 24);
		_keys[2] = Crc32(_keys[2], ch);
	}

	/// <summary>
	/// Calculate CRC32 checksum.
	/// </summary>
	private static uint Crc32(uint oldCrc, char ch)
	{
		// One table-driven CRC-32 step: the low byte of oldCrc XOR ch picks the table entry, which
		// is XORed with oldCrc shifted right by 8.
		return (Crc32Checksum._crc32Table[(oldCrc ^ ch) & 0xFF] ^ (oldCrc >> 8));
	}
	/// <summary>
	/// Read and test encrypted check bytes.
	/// </summary>
	private bool ReadCheckBytes()
	{
		byte decrypt = 0;
		byte[] enc_check_bytes = new byte[32768];
		// Reads exactly the 12 header bytes from the current position, so the stream must already
		// sit at the start of the entry data.
		_BaseStream.Read(enc_check_bytes, 0, HeaderLength);
		// All 12 bytes are decrypted to keep the key state in step, but only the last decrypted
		// byte is compared.
		for (int i = 0; i < HeaderLength; i++)
		{
			decrypt = Decrypt(enc_check_bytes[i]);
		}

		// With a data descriptor the CRC is not known in the local header, so the high byte of the
		// modification time is checked instead.
		if (!_headerInfo.HasDataDescriptor())
			return ((byte)(_headerInfo.Crc32 >> 24) == decrypt);
		else
			return ((byte)(_headerInfo.ModifiedTime >> 8) == decrypt);
	}
	/// <summary>
	/// Fetch key from dectipher engine
	/// </summary>
	private byte FetchKey()
	{
		// OR with 2 keeps temp non-zero, and temp * (temp ^ 1) stays below 2^32, so bits 8 to 15
		// of the product become the key byte.
		uint temp = (_keys[2] & 0xFFFF) | 2;
		return (byte)((temp * (temp ^ 1)) >> 8);
	}

	/// <summary>
	/// Decrypt byte with current key.
	/// </summary>
	private byte Decrypt(byte cipherByte)
	{
		cipherByte ^= this.FetchKey();
		this.UpdateKeys((char)cipherByte);
		return cipherByte;
	}
	#endregion
}
