/*
 * Wraps a stream so that each Read and Write advances a byte counter, exposed as Position. When
 * asked, it also keeps a running CRC-32 using the reflected polynomial 0xedb88320, starting from
 * all ones and inverted when read out through Crc. Reads can be capped at a fixed byte count, so
 * an item's data can be read without running into what follows it. CalculateCRC uses the same
 * wrapper to checksum the rest of a seekable stream and then rewinds it.
 */
using System;
using System.IO;

namespace Briderix.CalriTo.Zip
{
	/// <summary>
	/// Passes bytes through to another stream, counting them (Position), optionally computing
	/// their CRC-32 and optionally limiting reads to a given number of bytes (0 = no limit).
	/// </summary>
	internal class UtilityStream : Stream
	{
		/// <summary>
		/// Built once for the type; entry n is the CRC remainder of the single byte n after eight
		/// shift steps.
		/// </summary>
		private static readonly uint[] CrcTable = CreateCrcTable();

		private Stream inner;
		private bool computeCrc;
		private long limit;
		private long position;
		/// <summary>
		/// The register starts at all ones, and Crc inverts it. An empty input therefore gives
		/// 0xffffffff ^ 0xffffffff = 0.
		/// </summary>
		private uint crc = 0xffffffff;

		public UtilityStream(Stream inner, bool computeCrc, long limit)
		{
			this.inner = inner;
			this.computeCrc = computeCrc;
			this.limit = limit;
		}

		/// <summary>
		/// The CRC-32 of the bytes passed so far (0 when not computed).
		/// </summary>
		public long Crc
		{
			get { return computeCrc ? (long)(crc ^ 0xffffffff) : 0; }
		}

		public static long CalculateCRC(Stream stream)
		{
			// Reads from the current position to the end and then restores it, so the stream must
			// support Position. The wrapper is not disposed, because its Dispose would close the
			// stream.
			long start = stream.Position;
			UtilityStream counter = new UtilityStream(stream, true, 0);
			byte[] buffer = new byte[8192];
			while (counter.Read(buffer, 0, buffer.Length) > 0)
			{
			}
			stream.Position = start;
			return counter.Crc;
		}

		internal static uint UpdateCrc(uint crc, byte b)
		{
			// One step of the loop in Update, for callers that feed bytes one at a time with their
			// own register.
			return CrcTable[(crc ^ b) & 0xff] ^ (crc >> 8);
		}

		private static uint[] CreateCrcTable()
		{
			uint[] table = new uint[256];
			for (uint n = 0; n < 256; n++)
			{
				uint c = n;
				for (int k = 0; k < 8; k++)
				{
					// One bit per step: a set low bit shifts and xors in the polynomial, and a
					// clear one only shifts.
					c = ((c & 1) != 0) ? (0xedb88320 ^ (c >> 1)) : (c >> 1);
				}
				table[n] = c;
			}
			return table;
		}

		private void Update(byte[] buffer, int offset, int count)
		{
			if (!computeCrc) return;
			uint c = crc;
			for (int i = offset; i < offset + count; i++)
			{
				c = CrcTable[(c ^ buffer[i]) & 0xff] ^ (c >> 8);
			}
			crc = c;
		}

		public override int Read(byte[] buffer, int offset, int count)
		{
			// With limit 100 and position 90, a request for 8192 bytes becomes 10. At position 100
			// the count is 0, and 0 is returned without touching inner.
			if (limit > 0) count = (int)Math.Min(count, limit - position);
			if (count <= 0) return 0;
			int read = inner.Read(buffer, offset, count);
			// Only the bytes actually read go into the CRC and the count.
			Update(buffer, offset, read);
			position += read;
			return read;
		}

		public override void Write(byte[] buffer, int offset, int count)
		{
			Update(buffer, offset, count);
			inner.Write(buffer, offset, count);
			position += count;
		}

		public override bool CanRead { get { return inner.CanRead; } }
		public override bool CanSeek { get { return false; } }
		public override bool CanWrite { get { return inner.CanWrite; } }
		/// <summary>
		/// With a limit, Length reports the limit, not the inner stream's length.
		/// </summary>
		public override long Length { get { return (limit > 0) ? limit : inner.Length; } }

		public override long Position
		{
			get { return position; }
			set { throw new NotSupportedException(); }
		}

		public override void Flush()
		{
			inner.Flush();
		}

		public override long Seek(long offset, SeekOrigin origin)
		{
			throw new NotSupportedException();
		}

		public override void SetLength(long value)
		{
			throw new NotSupportedException();
		}

		protected override void Dispose(bool disposing)
		{
			// Closes inner whatever the caller passed in, since this class has no leave-open
			// option.
			if (disposing && inner != null) inner.Close();
			inner = null;
			base.Dispose(disposing);
		}
	}
}
