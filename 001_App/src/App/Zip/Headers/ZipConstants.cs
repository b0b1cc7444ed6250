/*
 * Gathers the fixed codes, record signatures, record lengths, buffer sizes and error messages
 * shared by the ZIP code; every member except AesVendorId is a compile-time constant.
 */
namespace  App.Zip.Headers
{
	internal class  ZipConstants
	{
		internal const int BufferSize = 1024;
		internal const int DeflateMethod = 8;
		internal const int WindowSize = 32768;
		internal const int DefaultCompressionLevel = -1;
		internal const int StoredMethod = 0;
		internal const int VersionMadeBy = 4;
		internal const int DefaultVersion = 50;
		internal const int ChunkSize = 262144;
		internal const string ErrorBeginZipWithoutHandler = "BeginZip() used without providing an event handler.";
		internal const string ErrorBeginUnzipWithoutHandler = "BeginUnzip() used without providing an event handler.";
		internal const int LocalFileHeaderSignature = 67324752;
		internal const int CentralDirectoryHeaderSignature = 33639248;
		internal const int EndOfCentralDirectorySignature = 101010256;
		internal const int Zip64EndOfCentralDirectorySignature = 101075792;
		internal const int Zip64EndLocatorSignature = 117853008;
		internal const int DataDescriptorSignature = 134695760;
		/// <summary>
		/// Equals DataDescriptorSignature, so code that compares a read signature against both
		/// cannot tell them apart.
		/// </summary>
		internal const int SplitDataDescriptorSignature = 134695760;
		internal const int SpanMarkerSignature = 808471376;
		internal const int DigitalSignatureSignature = 84233040;
		internal const int MaxSegmentSize = 65536;
		/// <summary>
		/// Each fixed length covers only the fixed-size part of a record; the variable-length name,
		/// extra field and comment bytes come after it.
		/// </summary>
		internal const int LocalHeaderFixedLength = 30;
		internal const int CentralHeaderFixedLength = 46;
		internal const int EndRecordFixedLength = 22;
		internal const int Zip64LocatorLength = 20;
		internal const int Zip64EndRecordFixedLength = 56;
		internal const int MinVersionNeeded = 10;
		internal const int VersionNeededForZip64 = 20;
		internal const int UnixSymlinkAttributes = 40960;
		internal const int AesDataSize = 7;
		internal const int AesExtraHeaderId = 39169;
		internal const int SupportedVersionOne = 1;
		internal const int SupportedVersionTwo = 2;
		internal const int AesMethodId = 99;
		internal const int AesExtraDataSize = 11;
		internal const int TimestampSize = 10;
		internal const int SaltSize8 = 8;
		internal const int TraditionalEncryptionHeaderSize = 12;
		internal const int AesKeyLength128 = 16;
		internal const int VersionFieldSize = 2;
		/// <summary>
		/// A static array rather than a constant, and AesParameters assigns this same instance to
		/// VendorId, so changing its bytes through any holder changes them for all.
		/// </summary>
		internal static byte[] AesVendorId = {65, 69};

        internal ZipConstants()
        {
        }
	}
}
