namespace  App.Zip.Headers
{
	internal class Zip64EndRecord
	{
        internal int DiskNumber;  // number of this disk
        internal int CentralDirDisk;  // disk where the central directory starts
        internal long EntriesOnDisk;  // central directory entries on this disk
        internal long TotalEntries;  // central directory entries in all
        internal long CentralDirSize;  // size of the central directory
        internal long CentralDirOffset;  // offset of the central directory

        public Zip64EndRecord()
        {
        }
	}
}
