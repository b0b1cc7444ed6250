/*
 * Plain data holder for one local file header; FileNameLength and ExtraFieldLength are separate
 * from FileName and ExtraField, and nothing here keeps them in agreement.
 */
using System;

namespace  App.Zip.Headers
{
	internal class  LocalFileHeader
	{
		internal int VersionNeeded;
		internal int Flags;
		internal int CompressionMethod;
		internal int LastModTime;
		internal int LastModDate;
		internal long Crc32;
		internal long CompressedSize;
		internal long UncompressedSize;
		internal int FileNameLength;
		internal int ExtraFieldLength;
		internal string FileName;
		internal byte[] ExtraField;

        public LocalFileHeader()
        {
        }
	}
}
