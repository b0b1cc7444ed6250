namespace  App.Zip.Headers
{
	internal class Zip64EndRecord
	{
        internal int DiskNumber;  // number of this disk
        internal int VersionNeeded;  // disk where the central directory starts
        internal long EntryCount;  // central directory entries on this disk
        internal long CentralDirectorySize;  // central directory entries in all
        internal long CentralDirectoryOffset;  // size of the central directory
        internal long ExtensibleDataSize;  // offset of the central directory

        public Zip64EndRecord()
        {
        }
	}
}
