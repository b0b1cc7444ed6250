/*
 * Plain data holder for one central directory entry, with no logic; the length fields are stored
 * apart from FileName, ExtraField and Comment, so any caller that sets one must keep the other in
 * step.
 */
using System;

namespace  App.Zip.Headers
{
	internal class  CentralDirectoryHeader
	{
		internal int VersionMadeBy;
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
		internal int CommentLength;
		internal int DiskNumber;
		internal int InternalAttributes;
		internal int ExternalAttributes;
		internal long HeaderOffset;
		internal string FileName;
		internal byte[] ExtraField;
		internal string Comment;

        public CentralDirectoryHeader()
        {
        }
	}
}
