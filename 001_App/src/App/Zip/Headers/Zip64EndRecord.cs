namespace  App.Zip.Headers
{
	internal class Zip64EndRecord
	{
        internal int DiskNumber;
        internal int VersionNeeded;
        internal long EntryCount;
        internal long CentralDirectorySize;
        internal long CentralDirectoryOffset;
        internal long ExtensibleDataSize;

        public Zip64EndRecord()
        {
        }
	}
}
