using System;
using System.IO;

namespace App.Zip.Headers
{
	/// <summary>
	/// The fields every item header holds (zip local and central headers, gzip header), and the
	/// Build/Load pair that writes and reads one.
	/// </summary>
	internal class EntryHeader
	{
		protected long jq;  // CRC-32 of the uncompressed data
		protected string jk;  // the item's file name without its path
		protected string jl;  // the item's path, ending in '/', or ""
		protected bool ji;  // the name needs the Unicode name extra field
		protected bool jj;  // always write the Zip64 fields
		private long size;
		private long compressedSize;
		private DateTime lastModified;
		private FileAttributes fileAttribute;

		internal EntryHeader()
		{
			jk = "";
			jl = "";
			lastModified = DateTime.Now;
		}

		public string Name
		{
			get { return jk; }
			set
			{
				jk = (value != null) ? value : "";
				ji = PathUtil.NeedsUnicode(jl + jk);
			}
		}

		public string Path
		{
			get { return jl; }
			set
			{
				jl = (value != null) ? value : "";
				ji = PathUtil.NeedsUnicode(jl + jk);
			}
		}

		public long CRC
		{
			get { return jq; }
			set { jq = value; }
		}

		public long Size
		{
			get { return size; }
			set { size = value; }
		}

		public long CompressedSize
		{
			get { return compressedSize; }
			set { compressedSize = value; }
		}

		public DateTime LastModified
		{
			get { return lastModified; }
			set { lastModified = value; }
		}

		public FileAttributes FileAttribute
		{
			get { return fileAttribute; }
			set { fileAttribute = value; }
		}

		public virtual void Build(Stream headerStream)
		{
		}

		public virtual bool Load(Stream srcStream)
		{
			return false;
		}
	}
}
