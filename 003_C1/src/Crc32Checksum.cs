using System;

/// <summary>
/// CRC-32 (the Zip polynomial 0xEDB88320) over byte buffers; the running value handed in is the
/// result of the previous call, 0 to start.
/// </summary>
internal class Crc32Checksum : IChecksumCalculator
{
	internal static uint[] _crc32Table = BuildTable();

	internal static uint[] Table
	{
		get { return _crc32Table; }
	}

	private static uint[] BuildTable()
	{
		uint[] table = new uint[256];
		for (uint i = 0; i < 256; i++)
		{
			uint c = i;
			for (int k = 0; k < 8; k++)
				c = (c & 1) != 0 ? 0xEDB88320 ^ (c >> 1) : c >> 1;
			table[i] = c;
		}
		return table;
	}

	public long ComputeChecksum(long checksum, byte[] buffer, int offset, int count)
	{
		uint crc = ~(uint)checksum;
		for (int i = offset; i < offset + count; i++)
			crc = _crc32Table[(crc ^ buffer[i]) & 0xFF] ^ (crc >> 8);
		return ~crc;
	}
}
