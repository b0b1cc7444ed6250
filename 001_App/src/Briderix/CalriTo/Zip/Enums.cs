namespace Briderix.CalriTo.Zip
{
	/// <summary>
	/// The error codes that a <see cref="ZipException"/> carries.
	/// </summary>
	public enum ErrorCode
	{
		OK = 0,
		Abort,
		PropertyValueOutOfRange,
		SourceEmpty,
		DestinationEmpty,
		DestinationNotWritable,
		DestStreamNotAllowedForZipWSpan,
		InvalidDirectory,
		DirectoryNotAccessible,
		InvalidFileName,
		ItemNameEmpty,
		ItemIndexOutOfRange,
		FileNotFound,
		FileOpenError,
		FileCreationFailed,
		FileExists,
		TempFileNameError,
		NotSupported,
		GzipFormatCompressionNotSupported,
		CompressionMethodNotSupported,
		InvalidWzAESEncryptionFormat,
		LocalHeaderSignatureNotFound,
		EndOfCentralDirectoryNotFound,
		CentralDirectoryCorrupt,
		CRCMismatch,
		CorruptData,
		InvalidPassword,
		UnexpectedError
	}

	/// <summary>
	/// Whether unzipping replaces files that already exist.
	/// </summary>
	public enum Overwrite
	{
		Never = 0,
		Always = 1
	}

	/// <summary>
	/// The encryption of an item: none, the standard (traditional) zip encryption, or WinZip AES
	/// with a 128, 192 or 256 bit key (Triple, the third strength).
	/// </summary>
	public enum Encryption
	{
		None = 0,
		Standard = 1,
		Aes128Bit = 2,
		Aes192Bit = 3,
		Triple = 4
	}

	/// <summary>
	/// The compression method of an item; the values are the zip method codes.
	/// </summary>
	public enum CompressionMethod
	{
		Store = 0,
		Deflate = 8
	}

	/// <summary>
	/// How hard the deflater works.
	/// </summary>
	public enum CompressionLevel
	{
		Low = 0,
		Medium = 1,
		High = 2
	}

	/// <summary>
	/// The format of an archive.
	/// </summary>
	public enum Format
	{
		Zip = 0,
		Gzip = 1
	}

	/// <summary>
	/// The kind of zip record a <c>ZipEntryHeader</c> reads or writes.
	/// </summary>
	public enum HeaderType
	{
		Local = 0,
		CentralDirEntry = 1,
		CentralDirEndRecord = 2
	}

	/// <summary>
	/// The stage a <see cref="ProgressEventArgs"/> reports.
	/// </summary>
	public enum Status
	{
		BeginZip,
		Zipping,
		EndZip,
		BeginUnzip,
		Unzipping,
		EndUnzip
	}
}
