using System;

namespace  App.Zip.Headers
{
	internal class  CentralDirectoryHeader
	{
		internal int VersionMadeBy;
		internal int VersionNeeded;
		internal int Flags;
		internal int CompressionMethod;
		internal int LastModDate;
		internal long CompressedSize;
		internal long UncompressedSize;
		internal long LocalHeaderOffset;
		internal int FileNameLength;
		internal int ExtraFieldLength;
		internal string FileName;
		internal byte[] ExtraField;

        public CentralDirectoryHeader()
        {
        }
	}
}
