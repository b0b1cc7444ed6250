using System;
using System.IO;

namespace Briderix.CalriTo.Zip
{
	/// <summary>
	/// A stream that is read or written once from start to end: it has no length or position,
	/// cannot seek, and refuses the direction it does not take (Read or Write).
	/// </summary>
	internal abstract class ForwardOnlyStream : Stream
	{
		public override bool CanSeek { get { return false; } }
		public override long Length { get { throw new NotSupportedException(); } }
		public override long Position { get { throw new NotSupportedException(); } set { throw new NotSupportedException(); } }
		public override long Seek(long offset, SeekOrigin origin) { throw new NotSupportedException(); }
		public override void SetLength(long value) { throw new NotSupportedException(); }
		public override int Read(byte[] buffer, int offset, int count) { throw new NotSupportedException(); }
		public override void Write(byte[] buffer, int offset, int count) { throw new NotSupportedException(); }
	}
}
