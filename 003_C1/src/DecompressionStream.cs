/*
 * One entry's bytes are read from a shared base stream. The inner EntryWindow cuts the base stream
 * off after the entry's size by using the _left counter, which it keeps on its owner. The outer
 * Read goes to that window either directly or through an inflating DeflateStream. Close closes the
 * base stream only when SetOwnsStream(true) was called first.
 */
using System;
using System.IO;
using System.IO.Compression;

/// <summary>
/// Reads one entry's data: at most size bytes of the base stream, stored (method 0) or deflated
/// (method 8, handed on to DeflateStream). The base stream is closed with it only when owned.
/// </summary>
internal class DecompressionStream : Stream
{
	private Stream _base;
	private Stream _data;
	/// <summary>
	/// This is only lowered by reads through EntryWindow. With a size of 100, reads of 64 and then
	/// 36 drain it, and later reads return 0.
	/// </summary>
	private long _left;
	private bool _ownsStream;

	/// <summary>
	/// If decompress is false, the raw bytes come back whatever the method is. For example, method
	/// 12 is passed through with decompress false, but it throws with decompress true.
	/// </summary>
	internal DecompressionStream(Stream stream, bool decompress, int size, int method)
	{
		_base = stream;
		_left = size;
		// DeflateStream reads its input in blocks, so the window is what keeps it from taking
		// bytes beyond this entry in the base stream.
		if (method == 8 && decompress)
			_data = new DeflateStream(new EntryWindow(this), CompressionMode.Decompress);
		else if (method == 0 || !decompress)
			_data = new EntryWindow(this);
		else
			throw new NotSupportedException(string.Format("Compression method {0} not supported.", method));
	}

	internal void SetOwnsStream(bool value)
	{
		_ownsStream = value;
	}

	public override bool CanRead { get { return true; } }
	public override bool CanSeek { get { return false; } }
	public override bool CanWrite { get { return false; } }
	public override long Length { get { throw new NotSupportedException(); } }
	public override long Position { get { throw new NotSupportedException(); } set { throw new NotSupportedException(); } }
	public override void Flush() { }
	public override long Seek(long offset, SeekOrigin origin) { throw new NotSupportedException(); }
	public override void SetLength(long value) { throw new NotSupportedException(); }
	public override void Write(byte[] buffer, int offset, int count) { throw new NotSupportedException(); }

	public override int Read(byte[] buffer, int offset, int count)
	{
		return _data.Read(buffer, offset, count);
	}

	public override void Close()
	{
		if (_ownsStream && _base != null)
			_base.Close();
		_base = null;
		base.Close();
	}

	/// <summary>
	/// The entry's compressed bytes: the base stream, cut off after size bytes.
	/// </summary>
	private class EntryWindow : Stream
	{
		private DecompressionStream _owner;

		internal EntryWindow(DecompressionStream owner)
		{
			_owner = owner;
		}

		public override int Read(byte[] buffer, int offset, int count)
		{
			// This clamps the request to what remains. With 10 bytes left and a request of 4096,
			// only 10 are asked for, and the cast to int fits because count is already an int.
			if (count > _owner._left)
				count = (int)_owner._left;
			if (count <= 0)
				return 0;
			int read = _owner._base.Read(buffer, offset, count);
			// The count is lowered by the bytes actually read, since the base stream may return
			// fewer than were asked for.
			_owner._left -= read;
			return read;
		}

		public override bool CanRead { get { return true; } }
		public override bool CanSeek { get { return false; } }
		public override bool CanWrite { get { return false; } }
		public override long Length { get { throw new NotSupportedException(); } }
		public override long Position { get { throw new NotSupportedException(); } set { throw new NotSupportedException(); } }
		public override void Flush() { }
		public override long Seek(long offset, SeekOrigin origin) { throw new NotSupportedException(); }
		public override void SetLength(long value) { throw new NotSupportedException(); }
		public override void Write(byte[] buffer, int offset, int count) { throw new NotSupportedException(); }
	}
}
