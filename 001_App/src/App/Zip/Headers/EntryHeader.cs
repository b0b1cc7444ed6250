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
		protected long crc;  // CRC-32 of the uncompressed data
		protected string name;  // the item's file name without its path
		protected string path;  // the item's path, ending in '/', or ""
		protected bool needsUnicodeName;  // the name needs the Unicode name extra field
		protected bool forceZip64;  // always write the Zip64 fields
		private long size;
		private long compressedSize;
		private DateTime lastModified;
		private FileAttributes fileAttribute;

		internal EntryHeader()
		{
			name = "";
			path = "";
			lastModified = DateTime.Now;
		}

		public string Name
		{
			get { return name; }
			set
			{
				name = (value != null) ? value : "";
				needsUnicodeName = PathUtil.NeedsUnicode(path + name);
			}
		}

		public string Path
		{
			get { return path; }
			set
			{
				path = (value != null) ? value : "";
				needsUnicodeName = PathUtil.NeedsUnicode(path + name);
			}
		}

		public long CRC
		{
			get { return crc; }
			set { crc = value; }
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
