using System;
using System.Collections;
using System.IO;
using System.ComponentModel;
using System.Reflection;
using System.ComponentModel.Design.Serialization;
using System.Runtime.CompilerServices;
using System.Text;
using App.Zip.Headers;

namespace Briderix.CalriTo.Zip
{

	/// <summary>
	/// Contains the properties and methods for managing a zip archive.
	/// </summary>
	[LicenseProvider(typeof(ArchiveLicenseProvider))]
	public class Archive : Component, ICollection, IListSource, IDisposable
	{
		private const int CentralDirectorySignature = 0x02014b50;
		private const FileAttributes VolumeLabelAttribute = (FileAttributes)0x08;

		private AsyncInvoker invoker;

		/// <summary>
		/// The <see cref="Archive"/> constructor.
		/// </summary>
		[Description("The Archive constructor")]
		public Archive()
		{
			LicenseManager.Validate(typeof(Archive));
			invoker = new AsyncInvoker(this);
			ResetState(true);
		}


		#region ICollection

		/// <summary>
		/// Gets whether the archive contains a <see langword="IList"/> to use as
		/// a data source.
		/// </summary>
		[Browsable(false)]
		public bool ContainsListCollection // interface ICollection
		{
			get { return true; }
		}

		/// <summary>
		/// Gets the <see langword="IList"/> representing the data source
		/// that the component is bound to.
		/// </summary>
		public IList GetList()
		{
			return archiveItems;
		}

		/************** Implementation **************/

		private int maxMemoryStreamSize = 102400;

		/// <summary>
		/// Indicates the number of in-memory bytes used for managing zip archives internally.
		/// </summary>
		[DefaultValue(102400)]
		public int MaxMemoryStreamSize
		{
			get { return maxMemoryStreamSize; }
			set { maxMemoryStreamSize = value; }
		}

		/// <summary>
		/// Disposes a Zip component
		/// </summary>
		public new void Dispose()
		{
			Clear();
			base.Dispose();
			GC.SuppressFinalize(this);
		}

		#endregion

		#region IList

		internal ArrayList archiveItems;

		/// <summary>
		/// Gets the number of items in the archive.
		/// </summary>
		[Browsable(false)]
		public int Count // interface IList
		{
			get { return archiveItems.Count; }
		}

		/// <summary>
		/// Indicates the item (<see cref="ArchiveItem"/>) at a given index in the archive.
		/// </summary>
		[Browsable(false)]
		public ArchiveItem this[int index]  // interface IList
		{
			get { return (ArchiveItem)archiveItems[index]; }
			set { archiveItems[index] = value; }
		}

		/// <summary>
		/// Contains the items (<see cref="ArchiveItem"/>) in the archive.
		/// </summary>
		[Browsable(false)]
		public ArrayList Items
		{
			get { return archiveItems; }
		}

		/// <summary>
		/// Gets whether the archive is thread-safe.
		/// </summary>
		[Browsable(false)]
		public bool IsSynchronized // interface IList
		{
			get { return archiveItems.IsSynchronized; }
		}

		/// <summary>
		/// Gets an object that can be used to synchronize access to the archive.
		/// </summary>
		[Browsable(false)]
		public object SyncRoot  // interface IList
		{
			get { return archiveItems.SyncRoot; }
		}

		/// <summary>
		/// Copies the archive content to a <see langword="Array"/>.
		/// </summary>
		/// <param name="array">The <see langword="Array"/> to copy to.</param>
		/// <param name="index">The starting index to copy from.</param>
		public void CopyTo(Array array, int index) // interface IList
		{
			archiveItems.CopyTo(array, index);
		}

		/// <summary>
		/// Gets an <see langword="Enumerator"/> for iterating through the archive.
		/// </summary>
		public IEnumerator GetEnumerator() // interface IList
		{
			return archiveItems.GetEnumerator();
		}

		#endregion

		#region Ad-hoc Read/Write

		int readItemIndex = 0;
		int readPosition = 0;
		MemoryStream readBuffer = null;
		ArrayList readCentralEntries = new ArrayList();
		bool writeFinished = false;
		bool writeStarted = false;
		// The bytes after an ended item when fewer than a signature's four, kept for the next chunk.
		byte[] writeTail = null;

		/// <summary>
		/// Reads the compressed data (in zip format) of the archive to a given byte <see langword="Array"/>.
		/// The use pattern for this method is as follows:
		/// <para><c>int readBytes;</c></para>
		/// <para><c>byte[] buffer = new byte[8192]</c></para>
		/// <para><c>do { readBytes = arch.Read(buffer); } while (readBytes > 0);</c></para>
		/// </summary>
		/// <param name="buffer">A byte <c>Array</c> to write the data into.</param>
		/// <param name="offset">The location to write the data in the buffer.</param>
		/// <param name="count">The size of the buffer.</param>
		/// <returns>The actual number of bytes written into buffer.  Call Read until
		/// the value returned is 0 to get the entire archive.</returns>
		public int Read(byte[] buffer, int offset, int count)
		{
			int numRead;

			// Read streams the archive lazily: each call serializes at most one item into an
			// in-memory buffer, so memory stays bounded by the largest single item rather than the
			// whole archive.
			if (readBuffer == null)
			{
				// Items are emitted first, in collection order; the central directory can only be
				// built after every item, because it needs each item's local header offset.
				if (readItemIndex < Count)
				{
					// The first item of a fresh read starts a new list of central directory
					// entries, so a second full Read pass does not append to the first pass's
					// list.
					if (readItemIndex == 0)
					{
						readCentralEntries = new ArrayList();
					}
					
					ZipEntryHeader smallCentralFileRec = new ZipEntryHeader();
					smallCentralFileRec.HeaderType = HeaderType.CentralDirEntry;
					// The local header offset is the running count of bytes already handed to the
					// caller, which is only correct because every byte read so far came out of
					// this same sequence of buffers.
					smallCentralFileRec.CurrCDEntry.HeaderOffset = readPosition;
					smallCentralFileRec.CurrCDEntry.DiskNumber = 0;
					smallCentralFileRec.Encryption = Encryption.None;
					readBuffer = new MemoryStream();
					this[readItemIndex++].WriteItem(readBuffer, smallCentralFileRec);
					readBuffer.Position = 0;
					readCentralEntries.Add(smallCentralFileRec);
				}
				else if (readItemIndex == Count)
				{
					readItemIndex++;
					readBuffer = new MemoryStream();
					ZipEntryHeader endCentralFileRec = new ZipEntryHeader();
					endCentralFileRec.HeaderType = HeaderType.CentralDirEndRecord;
					// The central directory starts at the running count of bytes handed out so far,
					// right after the last item (0 with no items).
					endCentralFileRec.CDEndRecord.CentralDirOffset = readPosition;
					endCentralFileRec.ArchiveComment = comment;
					foreach (ZipEntryHeader scfr in readCentralEntries)
					{
						scfr.Build(readBuffer);
						endCentralFileRec.CDEndRecord.CentralDirSize += scfr.HeaderSize;
						endCentralFileRec.CDEndRecord.EntriesOnDisk += 1;
						endCentralFileRec.CDEndRecord.TotalEntries += 1;
					}
					endCentralFileRec.Build(readBuffer);
					readBuffer.Position = 0;
					// The EndZip progress event is raised on the last item only, and only when the
					// archive has items.
					if (Count != 0) this[Count - 1].RaiseProgress(new ProgressEventArgs(Status.EndZip, this[Count - 1], this[Count - 1].Size));
				}
				else
				{
					return 0;
				}
			}

			numRead = readBuffer.Read(buffer, offset, count);
			readPosition += numRead;

			// A short read means the current buffer is exhausted. It is dropped and the call
			// recurses to fill the rest of the caller's buffer from the next item or section. For
			// example, with count 8192 and 3000 bytes left, 3000 are copied and a recursive Read
			// asks for 5192 more at offset + 3000.
			if (numRead < count)
			{
				readBuffer = null;
				// The recursion ends when the final state returns 0, so the total returned is less
				// than count only at the end of the archive.
				return numRead + Read(buffer, offset + numRead, (count - numRead));
			}

			return numRead;
		}

		/// <summary>
		/// Writes a portion (a buffer) of the compressed data (in zip format) to the archive.
		/// The call should be terminated by calling <c>Write()</c>
		/// with a count of zero.  The same caution mentioned for <c>Read()</c>
		/// about buffer copying and memory consumption apply to this
		/// method.
		/// </summary>
		/// <param name="buffer">The source buffer.</param>
		/// <param name="offset">The offset into the source buffer to start from.</param>
		/// <param name="count">The number of bytes to write from the source.</param>
		public void Write(byte[] buffer, int offset, int count)
		{
			writeStarted = true;
			// Write treats a count of zero as the terminating call and ignores it. Any data after
			// the central directory has been detected is also ignored.
			if (writeFinished || count == 0) return;
			if (writeTail != null)
			{
				byte[] joined = new byte[writeTail.Length + count];
				writeTail.CopyTo(joined, 0);
				Array.Copy(buffer, offset, joined, writeTail.Length, count);
				buffer = joined; offset = 0; count = joined.Length;
			}
			// Incoming bytes are always decoded into the last item in the list, so an empty
			// archive first gets a blank item to receive them.
			if (archiveItems.Count == 0) archiveItems.Add(new ArchiveItem(this));
			while (count > 0 && !writeFinished)
			{
				ArchiveItem item = this[archiveItems.Count - 1];
				// WriteDecompressedChunk advances offset and count past the bytes it consumed. It
				// returns true once the current item is complete.
				if (writeTail != null || item.WriteDecompressedChunk(buffer, ref offset, ref count))
				{
					// With fewer than four bytes left in this chunk, the peek waits for the next one.
					writeTail = null;
					if (count < 4) { writeTail = new byte[count]; Array.Copy(buffer, offset, writeTail, 0, count); return; }
					// The next four bytes are peeked through a copy of the offset, so the real
					// offset is not moved by the peek. If the bytes equal the central directory
					// signature, the item data has ended and the rest of the input is directory
					// metadata that is not parsed.
					int tempOffset = offset;
					writeFinished = PathUtil.ReadInt32(buffer, ref tempOffset) == CentralDirectorySignature;
					if (writeFinished && Count > 0)
					{
						item.RaiseProgress(new ProgressEventArgs(Status.EndUnzip, item, item.Size));
					}
					else if (count > 0 && !writeFinished)
					{
						archiveItems.Add(new ArchiveItem(this));
					}
				}
			}
		}

		#endregion

		#region Archive Properties

		string comment = null;

		/// <summary>
		/// Sets and Gets archive comments.
		/// </summary>
		[Category("Archive"), Description("Set or Get archive comments."), DefaultValue(null)]
		public string Comment
		{
			get { return comment; }
			set
			{
				// Setting a null comment stores an empty string, so the Read and Zip methods never
				// have a null comment to write.
				if (value == null)
				{
					comment = "";
				}
				else
				{
					// The limit of 65535 matches the 16-bit comment length field in the zip end
					// record. The check counts characters, not encoded bytes.
					if (value.Length > 65535) throw new ArgumentException("A Zip file comment has a maximum lengt of 65535 bytes.");
					comment = value;
				}
			}
		}


		string password = "";
		/// <summary>
		/// Sets the default Password for zipping or unzipping, if not set on the ArchiveItem.
		/// </summary>
		[Category("Archive"), DefaultValue(""), Description("Sets the default Password for zipping or unzipping, if not set on the ArchiveItem.")]
		public string Password
		{
			get { return password; }
			set 
			{
				// Null is accepted and normalized to an empty string. Any password longer than 128
				// characters is rejected before it is stored.
				if (value != null && value.Length > 128)	 throw new ArgumentException("Password must be no greater than 128 characters.");
				password = (value != null) ? value : "" ; 
			}
		}

		object tag;

		/// <summary>
		/// Gets or sets an object reference that can be used to associate this instance with any other.
		/// </summary>
		[DefaultValue(null), Browsable(false), Description("Gets or sets an object reference that can be used to associate this instance with any other.")]
		public object Tag
		{
			get { return tag; }
			set { tag = value; }
		}

		CompressionMethod defaultCompressionMethod;

		/// <summary>
		/// Sets the default compression method for zipping, if not set on the ArchiveItem.
		/// </summary>
		[DefaultValue(CompressionMethod.Deflate), Description("Sets the default compression method for zipping, if not set on the ArchiveItem."), Category("Archive")]
		public CompressionMethod DefaultCompressionMethod
		{
			get { return defaultCompressionMethod; }
			set
			{
				// Only Store and Deflate are accepted as default methods; any other value throws
				// PropertyValueOutOfRange and leaves the current value unchanged.
				switch (value)
				{
					case CompressionMethod.Store:
					case CompressionMethod.Deflate:
						defaultCompressionMethod = value;
						return;
				}
				ThrowError(ErrorCode.PropertyValueOutOfRange);
			}
		}

		string destinationDirectory = ".";

		/// <summary>
		/// Gets or sets the directory that items are unzipped to.
		/// </summary>
		[Description("Sets the default compression method for zipping, if not set on the ArchiveItem."), DefaultValue(CompressionMethod.Deflate), Category("Archive")]
		public string DestinationDirectory
		{
			get { return destinationDirectory; }
			set { destinationDirectory = (value != null) ? value : "."; }
		}

		string tempFileDirectory;

		/// <summary>
		/// Specifies the directory used for storing any temporary files generated.
		/// </summary>
		[Category("Archive"), DefaultValue("The system temporary file directory"), Description("Specifies the directory used for storing any temporary files generated.")]
		public string TempFileDirectory
		{
			get { return tempFileDirectory; }
			set
			{
				// The value is cleared before validation, so an invalid or empty value falls back
				// to the system temporary directory that CreateTempFileName chooses.
				tempFileDirectory = "";
				if (value != null && value.Length > 0)
				{
					string directory = value.Trim();
					if (!Directory.Exists(directory))
					{
						ThrowError(ErrorCode.InvalidDirectory);
					}
					// A separator is appended so that CreateTempFileName can join the directory
					// and file name by plain concatenation.
					if (!PathUtil.EndsWithSeparator(directory))
					{
						tempFileDirectory = directory + '/';
						return;
					}
					tempFileDirectory = directory;
				}
			}
		}

		CompressionLevel compressionLevel;
		internal bool compressionChanged = false;

		/// <summary>
		/// Chooses low, medium, or high compression.
		/// </summary>
		[Description("Choose low, medium, or high compression."), DefaultValue(CompressionLevel.Medium), Category("Archive")]
		public CompressionLevel CompressionLevel
		{
			get { return compressionLevel; }
			set
			{
				if (value < CompressionLevel.Low || value > CompressionLevel.High)
				{
					ThrowError(ErrorCode.PropertyValueOutOfRange);
				}
				// compressionChanged records that the level differs from the value held until now.
				// It is reset after each zip and by ResetState.
				if (value != compressionLevel)
				{
					compressionChanged = true;
				}
				compressionLevel = value;
			}
		}

		int progressSize;

		/// <summary>
		/// Specifies the frequency for raising the progress event, based on the number of kilobytes processed.
		/// </summary>
		[DefaultValue(1024), Category("Archive"), Description("Specifies the frequency for raising the progress event, based on the number of kilobytes processed.")]
		public int ProgressSize
		{
			get { return progressSize; }
			set
			{
				// The accepted range is 8 to 32768 kilobytes. This check throws ZipException
				// directly instead of going through ThrowError.
				if (value < 8 || value > 32768)
				{
					throw new ZipException(ErrorCode.PropertyValueOutOfRange);
				}
				progressSize = value;
			}
		}

		internal Format archiveFormat;

		/// <summary>
		/// Gets the format of the archive.
		/// </summary>
		[Browsable(false)]
		public Format Format
		{
			get { return archiveFormat; }
		}

		SpanConfiguration spanConfiguration;

		/// <summary>
		/// Gets or sets the configuration used for spanning the archive over several volumes.
		/// </summary>
		[ReadOnly(true), Browsable(false)]
		public SpanConfiguration SpanConfiguration
		{
			get
			{
				// The getter never returns null: it creates a default configuration on demand and
				// reattaches this archive as its parent on every read.
				if (spanConfiguration == null)
				{
					spanConfiguration = new SpanConfiguration();
				}
				spanConfiguration.Parent = this;
				return spanConfiguration;
			}
			set
			{
				// Spanning and self-extraction exclude each other. The other configuration must be
				// set to null before this one can be assigned.
				if (value != null && selfExtractConfiguration != null)
				{
					throw new InvalidOperationException("Spanning cannot be used with self-extracting files: set SelfExtractionConfiguration to 'null'");
				}
				spanConfiguration = value;
				if (spanConfiguration != null)
				{
					spanConfiguration.Parent = this;
				}
			}
		}

		SelfExtractConfiguration selfExtractConfiguration;

		/// <summary>
		/// Gets or sets the configuration used for creating a self-extracting archive.
		/// </summary>
		[ReadOnly(true), Browsable(false)]
		public SelfExtractConfiguration SelfExtractConfiguration
		{
			get
			{
				// Reading this property creates a configuration whenever the field is null.
				// Because ZipArchive tests the field for null, merely reading this getter turns
				// later zips into self-extracting output.
				if (selfExtractConfiguration == null)
				{
					selfExtractConfiguration = new SelfExtractConfiguration();
				}
				return selfExtractConfiguration;
			}
			set
			{
				if (value != null && spanConfiguration != null)
				{
					throw new InvalidOperationException("Self-extraction cannot be used while spanning: set your SpanConfiguration to 'null'");
				}
				selfExtractConfiguration = value;
			}
		}

		long totalSize = 0;

		/// <summary>
		/// Gets the uncompressed data size of all items in the archive.
		/// </summary>
		[Description("The uncompressed data size of all ArchiveItems"), Browsable(false)]
		public long Size
		{
			get
			{
				// The cached total is recomputed when it is zero, or after streaming Write has
				// started, since in that case items keep growing while data is decoded.
				if (totalSize == 0 || writeStarted)
				{
					totalSize = 0;
					foreach (ArchiveItem item in this)
					{
						totalSize += item.Size;
					}
				}
				return totalSize;
			}
		}

		#endregion

		#region Encryption Properties

		Encryption defaultEncryption = Encryption.None;

		/// <summary>
		/// Sets the default encryption for zipping, if not set on the ArchiveItem.
		/// </summary>
		[DefaultValue(Encryption.None), Category("Archive"), Description("Sets the default encryption for zipping, if not set on the ArchiveItem.")]
		public Encryption DefaultEncryption
		{
			get { return defaultEncryption; }
			set
			{
				// This range check depends on the Encryption enum values being ordered from None
				// to Triple.
				if (value < Encryption.None || Encryption.Triple < value)
				{
					ThrowError(ErrorCode.PropertyValueOutOfRange);
				}

				defaultEncryption = value;
			}
		}

		#endregion

		#region Zip Properties

		bool preservePath = false;

		/// <summary>
		/// Specifies whether to preserve paths during zipping and unzipping.
		/// </summary>
		[DefaultValue(false), Category("Archive"), Description("Specifies whether to preserve paths during zipping and unzipping.")]
		public bool PreservePath
		{
			get { return preservePath; }
			set { preservePath = value; }
		}

		/// <summary>
		/// Specifies whether sub-directories should be searched when wild-cards
		/// are used to specify the files to zip, add, or insert.
		/// </summary>
		[Category("Archive"), DefaultValue(false), Description("Specifies whether sub-directories should be searched when wild-cards are used to specify the files to zip, add, or insert.")]
		public bool IncludeSubs { get { return includeSubs; } set { includeSubs = value; } }
		bool includeSubs = false;

		#endregion

		#region Unzip Properties

		Overwrite overwrite = Overwrite.Never;

		/// <summary>
		/// Specifies whether to overwrite files when unzipping.
		/// </summary>
		[DefaultValue(Overwrite.Never), Category("Archive"), Description("Specifies whether to overwrite files when unzipping.")]
		public Overwrite Overwrite
		{
			get { return overwrite; }
			set
			{
				if (value < Overwrite.Never || Overwrite.Always < value)
				{
					ThrowError(ErrorCode.PropertyValueOutOfRange);
				}

				overwrite = value;
			}
		}

		string excludePattern = null;

		/// <summary>
		/// Gets or sets the exclude pattern to use when wild-cards
		/// are used to specify the files to zip, add, or insert.
		/// </summary>
		[DefaultValue(null), Category("Archive"), Description("Gets or sets the exclude pattern to use when wild-cards are used to specify the files to zip, add, or insert.")]
		public string ExcludePattern
		{
			get { return excludePattern; }
			set { excludePattern = (value != null) ? value.Trim() : value; }
		}

		#endregion

		#region Span Properties

		internal string volumeLabelText = "";
		///<exclude/>
		[Browsable(false)]
		public string VolumeLabel
		{
			get { return volumeLabelText; }
			set { volumeLabelText = (value != null) ? value.Trim() : ""; }
		}

		#endregion

		#region Async

		/// <summary>
		/// Gets or sets the object used to marshal event-handler calls
		/// when they are raised.
		/// </summary>
		[ DefaultValue(null), Category("Archive"), Description("Gets or sets the object used to marshal event-handler calls when they are raised.")]
		public System.ComponentModel.ISynchronizeInvoke SynchronizingObject
		{
			get { return ThreadSafe.SynchronizingObject; }
			set { ThreadSafe.SynchronizingObject = value; }
		}

		#endregion

		#region Events

		ProgressEventHandler progressHandler = null;
		/// <summary>
		/// Raised to report the progress of a zip or unzip operation.
		/// </summary>
		[Description("Raised to report the progress of a zip or unzip operation."), Category("Progress")]
		public event ProgressEventHandler Progress
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { progressHandler += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { progressHandler -= value; }
		}

		SpanProgressEventHandler spanProgressHandler = null;
		/// <summary>
		/// Raised to report the progress of copying a spanned archive to removeable media.
		/// </summary>
		[Description("Raised to report the progress of copying a spanned archive to removeable media."), Category("Progress"), 
			Obsolete("SpanProgress is no longer used. The Progress event should be used instead.")]
		public event SpanProgressEventHandler SpanProgress
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { spanProgressHandler += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { spanProgressHandler -= value; }
		}

		DiskEventHandler diskHandler = null;
		/// <summary>
		/// Raised when a removable media is required for spanning disks.
		/// </summary>
		[Description("Raised when a removable media is required for spanning disks."), Category("Progress")]
		public event DiskEventHandler Disk
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { diskHandler += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { diskHandler -= value; }
		}

		ExceptionEventHandler exceptionHandler = null;
		/// <summary>
		/// Raised when an non-fatal exception (warning) is encountered.
		/// </summary>
		[Description("Raised when an non-fatal exception (warning) is encountered."), Category("Progress")]
		public event ExceptionEventHandler Exception
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { exceptionHandler += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { exceptionHandler  -= value; }
		}

		/// <summary>
		/// Raised when the <see cref="Busy"/> property changes.
		/// </summary>
		[Description("Raised when the Busy property changes."), Category("Progress")]
		public event EventHandler BusyChanged
		{
			add { ThreadSafe.BusyChanged += value; }
			remove { ThreadSafe.BusyChanged -= value; }
		}

		EndEventHandler endZipHandler = null;
		/// <summary>
		/// Raised when a BeginZip operation completes.
		/// </summary>
		[Description("Raised when a BeginZip operation completes."), Category("Completion")]
		public event EndEventHandler EndZip
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { endZipHandler += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { endZipHandler  -= value; }
		}

		EndEventHandler endUnzipHandler = null;
		/// <summary>
		/// Raised when a BeginUnzip operation completes.
		/// </summary>
		[Description("Raised when a BeginUnzip operation completes."), Category("Completion")]
		public event EndEventHandler EndUnzip
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { endUnzipHandler += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { endUnzipHandler -= value; }
		}

		#endregion

		#region ThreadSafe

		internal AsyncInvoker ThreadSafe
		{
			get { return invoker; }
		}

		/// <summary>
		/// Gets whether zip or unzip is in progress.
		/// </summary>
		[Browsable(false)]
		public bool Busy
		{
			get { return ThreadSafe.Busy; }
		}

		/// <summary>
		/// Gets or sets a value that controls
		/// the processing of events during blocking method calls.
		/// </summary>
		[Category("Archive"), Description("Gets or sets a value that controls the processing of events during blocking method calls."), DefaultValue(true)]
		public bool DoEvents
		{
			get { return ThreadSafe.DoEvents; }
			set { ThreadSafe.DoEvents = value; }
		}

		#endregion

		#region ASynchronous Zip Calls

		/// <summary>
		/// Aborts the current on-going operation.
		/// </summary>
		[Description("To abort the current on-going operation")]
		public void Abort()
		{
			// Abort is forwarded to every item, so only the item currently being processed can
			// react to it.
			for (int i = 0; i < Count; i++)
			{
				this[i].Abort();
			}
		}

		/// <summary>
		/// Quickly compresses the source with wildcard to the destination.
		/// </summary>
		[Description("To compress a given source, wildcard")]
		public void QuickZip(string source, Stream destination)
		{
			ThreadSafe.InvokeAndWait(new ZipArchiveDelegate(ZipArchive), new object[] { source, "", destination });
		}

		/// <summary>
		/// Begins an asynchronous Zip operation.
		/// </summary>
		/// <remarks>
		/// <para>This is an asynchronous call, it does <b>not</b> block.</para>
		/// </remarks>
		[Description("Begins an asynchronous Zip operation, zip a given source to a stream.")]
		public IAsyncResult BeginQuickZip(string source, Stream destination, object state)
		{
			// The Begin methods require a completion handler up front, because the result of an
			// asynchronous operation is reported only through EndZip or EndUnzip.
			if (endZipHandler == null) throw new System.InvalidOperationException("BeginZip() used without providing an event handler.");
			return ThreadSafe.InvokeAndReturn(new ZipArchiveDelegate(ZipArchive), new ZipCompletionDelegate(OnZipCompleted), state, new object[] { source, "", destination });
		}

		/// <summary>
		/// Calls the quick zip operation to completion to zip the source to a file destination.
		/// </summary>
		[Description("To compress a given source with wildcard to a file")]
		public void QuickZip(string source, string destination)
		{
			ThreadSafe.InvokeAndWait(new ZipArchiveDelegate(ZipArchive), new object[] { source, destination, null });
		}

		/// <summary>
		/// Begins an asynchronous Zip operation.
		/// </summary>
		/// <remarks>
		/// <para>This is an asynchronous call, it does <b>not</b> block.</para>
		/// </remarks>
		[Description("Begins an asynchronous Zip operation, zip a given source to a file.")]
		public IAsyncResult BeginQuickZip(string source, string destination, object state)
		{
			if (endZipHandler == null) throw new System.InvalidOperationException("BeginZip() used without providing an event handler.");
			return ThreadSafe.InvokeAndReturn(new ZipArchiveDelegate(ZipArchive), new ZipCompletionDelegate(OnZipCompleted), state, new object[] { source, destination, null });
		}

		/// <summary>
		/// Compresses the items in the current archive to the specified stream destination.
		/// </summary>
		[Description("To compress the current collection to a stream")]
		public void Zip(Stream destination)
		{
			ThreadSafe.InvokeAndWait(new ZipArchiveDelegate(ZipArchive), new object[] { "", "", destination });
		}

		/// <summary>
		/// Begins an asynchronous Zip operation.
		/// </summary>
		/// <remarks>
		/// <para>This is an asynchronous call, it does <b>not</b> block.</para>
		/// </remarks>
		[Description("Begins an asynchronous Zip operation.")]
		public IAsyncResult BeginZip(Stream destination, object state)
		{
			if (endZipHandler == null) throw new System.InvalidOperationException("BeginZip() used without providing an event handler.");
			return ThreadSafe.InvokeAndReturn(new ZipArchiveDelegate(ZipArchive), new ZipCompletionDelegate(OnZipCompleted), state, new object[] { "", "", destination });
		}

		/// <summary>
		/// Compresses the items in the current collection to the specified file destination.
		/// </summary>
		[Description("To compress the current collection to a zip file")]
		public void Zip(string destination)
		{
			ThreadSafe.InvokeAndWait(new ZipArchiveDelegate(ZipArchive), new object[] { "", destination, null });
		}

		/// <summary>
		/// Begins an asynchronous Zip operation.
		/// </summary>
		/// <remarks>
		/// <para>This is an asynchronous call, it does <b>not</b> block.</para>
		/// </remarks>
		[Description("Begins an asynchronous Zip operation, zip to a file.")]
		public IAsyncResult BeginZip(string destination, object state)
		{
			if (endZipHandler == null) throw new System.InvalidOperationException("BeginZip() used without providing an event handler.");
			return ThreadSafe.InvokeAndReturn(new ZipArchiveDelegate(ZipArchive), new ZipCompletionDelegate(OnZipCompleted), state, new object[] { "", destination, null });
		}

		#endregion

		#region ASynchronous UnZip Calls

		/// <summary>
		/// Unzips a given zip file to a specified directory.
		/// </summary>
		[Description("To unzip a given zip file to a specified directory.")]
		public void QuickUnzip(string source, string destination)
		{
			// The Unzip overloads set DestinationDirectory as a lasting side effect before
			// starting, so the new directory also applies to any later unzip.
			DestinationDirectory = destination;
			ThreadSafe.InvokeAndWait(new UnzipArchiveDelegate(this.UnzipArchive), new object[] { source, null });
		}

		/// <summary>
		/// Begins an asynchronous Unzip operation.
		/// </summary>
		/// <remarks>
		/// <para>This is an asynchronous call, it does <b>not</b> block.</para>
		/// </remarks>
		[Description("Begins an asynchronous Unzip operation, to unzip a given zip file to a specified directory.")]
		public IAsyncResult BeginQuickUnzip(string source, string destination, object state)
		{
			if (endUnzipHandler == null) throw new System.InvalidOperationException("BeginUnzip() used without providing an event handler.");
			DestinationDirectory = destination;
			return ThreadSafe.InvokeAndReturn(new UnzipArchiveDelegate(this.UnzipArchive), new UnzipCompletionDelegate(this.OnUnzipCompleted), state, new object[] { source, null });
		}

		/// <summary>
		/// Loads the archive stream and decompresses all of the items to the specified destination.
		/// </summary>
		[Description("To load the source stream and decompress it")]
		public void QuickUnzip(Stream source, string destination)
		{
			DestinationDirectory = destination;
			ThreadSafe.InvokeAndWait(new UnzipArchiveDelegate(this.UnzipArchive), new object[] { "", source });
		}

		/// <summary>
		/// Begins an asynchronous Unzip operation.
		/// </summary>
		/// <remarks>
		/// <para>This is an asynchronous call, it does <b>not</b> block.</para>
		/// </remarks>
		[Description("Begins an asynchronous Unzip operation.")]
		public IAsyncResult BeginQuickUnzip(Stream source, string destination, object state)
		{
			if (endUnzipHandler == null) throw new System.InvalidOperationException("BeginUnzip() used without providing an event handler.");
			DestinationDirectory = destination;
			return ThreadSafe.InvokeAndReturn(new UnzipArchiveDelegate(this.UnzipArchive), new UnzipCompletionDelegate(this.OnUnzipCompleted), state, new object[] { "", source });
		}

		/// <summary>
		/// Decompresses the items in the current collection to the specified destination directory.
		/// </summary>
		[Description("To decompress the items in the current collection to a destination directory")]
		public void Unzip(string destination)
		{
			DestinationDirectory = destination;
			ThreadSafe.InvokeAndWait(new UnzipArchiveDelegate(this.UnzipArchive), new object[] { "", null });
		}

		/// <summary>
		/// Begins an asynchronous Unzip operation.
		/// </summary>
		/// <remarks>
		/// <para>This is an asynchronous call, it does <b>not</b> block.</para>
		/// </remarks>
		[Description("Begins an asynchronous Unzip operation.")]
		public IAsyncResult BeginUnzip(string destination, object state)
		{
			if (endUnzipHandler == null) throw new System.InvalidOperationException("BeginUnzip() used without providing an event handler.");
			DestinationDirectory = destination;
			return ThreadSafe.InvokeAndReturn(new UnzipArchiveDelegate(this.UnzipArchive), new UnzipCompletionDelegate(this.OnUnzipCompleted), state, new object[] { "", null });
		}


		#endregion


		#region Structure		

		internal ArchiveVolumeStream spanStream;
		internal MemoryStream scratchStream;
		private long processedTotal;

		/// <summary>
		/// Clears all of the items in the current collection without resetting the other properties.
		/// </summary>
		[Description("To clear the items in the current collection without resetting the other properties.")]
		public void Clear()
		{
			// Each item releases its streams before the list is cleared, so no file handles stay
			// open after Clear.
			for (int i = 0; i < Count; i++)
			{
				this[i].ReleaseStreams();
				this[i] = null;
			}
			archiveItems.Clear();
			// Closing the open-archive stream here means that any items read from it can no longer
			// be extracted.
			if (spanStream != null) spanStream.Close();
			if (scratchStream != null) scratchStream.Close();
			ResetState(false);
			// A full collection is forced after large archives to release buffers held by the
			// cleared items.
			GC.Collect();
		}
		
		/// <summary>
		/// Clears all of the items in the current collection and resets all of the properties to the defaults.
		/// </summary>
		[Description("To clear the current collection and reset all of the properties to the defaults.")]
		public void Reset()
		{
			// Reset, unlike Clear, leaves spanStream open until ResetState closes it, and it
			// resets the configurable properties as well.
			for (int i = 0; i < Count; i++)
			{
				this[i].ReleaseStreams();
			}
			archiveItems.Clear();
			ResetState(true);
		}

		/// <summary>
		/// Loads a zip archive to the collection, closing any archive that is currently loaded.
		/// </summary>
		[Description("To load the given zip archive file to the collection for further manipulation.")]
		public void Open(string zipArchive)
		{
			if (zipArchive == null) ThrowError(ErrorCode.SourceEmpty);
			ThreadSafe.InvokeAndWait(new OpenArchiveDelegate(this.OpenArchive), new object[] { zipArchive, null });
		}

		/// <summary>
		/// Loads a zip archive to the collection, closing any archive that is currently loaded.
		/// </summary>
		[Description("To load the given source stream archive to the collection for further manipulation.")]
		public void Open(Stream zipArchive)
		{
			if (zipArchive == null) ThrowError(ErrorCode.SourceEmpty);
			ThreadSafe.InvokeAndWait(new OpenArchiveDelegate(this.OpenArchive), new object[] { "", zipArchive });
		}

		private void OpenArchive(string zipArchiveName, Stream zipArchiveStream) // other load.
		{
			totalSize = 0;
			zipArchiveName = (zipArchiveName != null) ? zipArchiveName.Trim() : "";
			// Any previously loaded archive and its stream are cleared first, so an archive stays
			// open only until the next Open call.
			Clear();
			if (zipArchiveName.Length > 0)
			{
				// The file is opened read-only with FileShare.Read, so other readers can open it
				// but writers are locked out while the archive is open.
				spanStream = new ArchiveVolumeStream(new FileStream(zipArchiveName, FileMode.Open, FileAccess.Read, FileShare.Read), zipArchiveName, this);
			}
			else
			{
				spanStream = new ArchiveVolumeStream(zipArchiveStream, "stream", this);
			}
		}

		private void ResetState(bool resetProperties)
		{
			comment = "";
			volumeLabelText = "";
			totalSize = 0;
			processedTotal = 0;
			compressionChanged = false;
			if (resetProperties)
			{
				tempFileDirectory = "";
				progressSize = 1024;
				defaultCompressionMethod = CompressionMethod.Deflate;
				compressionLevel = CompressionLevel.Medium;
				archiveFormat = Format.Zip;
				preservePath = false;
				includeSubs = false;
				overwrite = Overwrite.Never;
				excludePattern = "";
				password = "";
				defaultEncryption = Encryption.None;
				spanConfiguration = null;
				selfExtractConfiguration = null;
				tag = null;
			}
			// A new list is created instead of clearing the old one, so any reference a caller
			// obtained earlier from Items no longer tracks the archive.
			archiveItems = new ArrayList();
			archiveFormat = Format.Zip;
			if (spanStream != null) spanStream.Close();
			spanStream = null;
			// A new scratch buffer is allocated on every reset. ZipArchive closes it and sets it
			// to null when it finishes.
			scratchStream = new MemoryStream();
		}

		#endregion

		#region Add

		/// <summary>
		/// Adds one or more items to the collection.  <c>source</c> can contain comma separated
		/// file names.
		/// </summary>
		[Description("To add one or more items to the collection. ")]
		public void Add(string source)
		{
			AddSource(source, IncludeSubs, ExcludePattern, PreservePath);
		}

		private void AddSource(string source, bool subs, string exclude, bool keepPath)
		{
			if (source == null) ThrowError(ErrorCode.SourceEmpty);
			ThreadSafe.InvokeAndWait(new AddItemsDelegate(this.AddItems), new object[] { source, null, null, subs, exclude, keepPath, Count });
		}

		/// <summary>
		/// Adds a stream item to the collection for later compression.
		/// </summary>
		[Description("To add one stream item to the collection with encryption specification. ")]
		public void Add(Stream source)
		{
			if (source == null) ThrowError(ErrorCode.SourceEmpty);
			ThreadSafe.InvokeAndWait(new AddItemsDelegate(this.AddItems), new object[] { "", source, null, false, "", false, archiveItems.Count });
		}
		/// <summary>
		/// Adds an item to the collection for later compression or encryption.
		/// </summary>
		[Description("To add an item to the collection. ")]
		public void Add(ArchiveItem value)
		{
			if (value == null) ThrowError(ErrorCode.SourceEmpty);
			ThreadSafe.InvokeAndWait(new AddItemsDelegate(this.AddItems), new object[] { "", null, value, false, "", false, archiveItems.Count });
		}

		private void AddItems(string source, Stream sourceStream, ArchiveItem sourceItem, bool subs, string exclude, bool keepPath, int startIndex)
		{
			totalSize = 0;
			// Items can be added or removed only while the archive format is plain zip.
			if (archiveFormat != Format.Zip) ThrowError(ErrorCode.GzipFormatCompressionNotSupported);
			if (sourceItem != null)
			{
				sourceItem.ParentArchive = this;
				// When paths are not preserved, an ArchiveItem added directly has its Path
				// cleared, so it is stored under its name alone.
				if (!PreservePath) sourceItem.Path = "";
				archiveItems.Insert(startIndex, sourceItem);
				return;
			}
			source = (source != null) ? source.Trim() : "";
			exclude = (exclude != null) ? exclude.Trim() : "";
			if (sourceStream != null)
			{
				AddStream(sourceStream, ref startIndex);
				return;
			}

			// The source can name several entries separated by Delimiter, a comma by default.
			// Empty entries, such as those produced by ",," or a trailing delimiter, are skipped.
			string[] entries = source.Split(new char[] { delimiter });
			string directory = null;
			string pattern = null;
			foreach (string entry in entries)
			{
				if (ThreadSafe.Aborting) ThrowError(ErrorCode.Abort);
				if (entry == "") continue;
				try
				{
					// An existing file is added as is. An existing directory is expanded with the
					// pattern "*". Anything else is split into a directory and a wildcard pattern.
					if (File.Exists(entry))
					{
						AddFile(entry, keepPath, subs, source, ref startIndex);
						continue;
					}
					if (Directory.Exists(entry))
					{
						directory = entry;
						if (!PathUtil.EndsWithSeparator(entry)) directory += "\\";
						pattern = "*";
					}
					else
					{
						PathUtil.SplitPath(entry, ref pattern, ref directory);
						if (pattern == null) pattern = "*";
						// A bare pattern such as "*.txt" has no directory part, so it is searched
						// in the current directory.
						if (directory.Length == 0) directory = "./";
					}
				}
				catch
				{
					PathUtil.SplitPath(entry, ref pattern, ref directory);
					if (pattern == null) pattern = "*";
				}
				// Every directory that does not exist raises InvalidDirectory and aborts the whole
				// add. Missing individual files only raise warnings.
				if (!Directory.Exists(directory)) ThrowError(ErrorCode.InvalidDirectory);
				AddDirectoryFiles(directory, pattern, subs, exclude, keepPath, source, ref startIndex);
			}
		}

		private void AddDirectoryFiles(string directory, string pattern, bool subs, string exclude, bool keepPath, string source, ref int index)
		{
			string[] files;
			try
			{
				files = Directory.GetFiles(directory, pattern);
			}
			catch
			{
				RaiseWarning(Count, new ZipException(ErrorCode.DirectoryNotAccessible));
				return;
			}

			// The exclude list is an exact string comparison between paths returned by two
			// GetFiles calls on the same directory, so both lists use the same path form.
			string[] excludedFiles = new string[] { "" };
			if (exclude != null && exclude.Length > 0) excludedFiles = Directory.GetFiles(directory, exclude);

			foreach (string file in files)
			{
				if (ThreadSafe.Aborting) ThrowError(ErrorCode.Abort);
				bool excluded = false;
				foreach (string excludedFile in excludedFiles)
				{
					if (file == excludedFile)
					{
						excluded = true;
						break;
					}
				}
				if (!excluded) AddFile(file, keepPath, subs, source, ref index);
			}

			if (subs)
			{
				// Each subdirectory is first added as an item of its own, with a trailing
				// separator, and its contents are added afterwards, so a folder entry always comes
				// before the files inside it.
				foreach (string subDirectory in Directory.GetDirectories(directory))
				{
					string subPath = subDirectory;
					if (!PathUtil.EndsWithSeparator(subPath)) subPath += "\\";
					AddFile(subPath, keepPath, subs, source, ref index);
					AddDirectoryFiles(subDirectory, pattern, subs, exclude, keepPath, source, ref index);
				}
			}
		}

		private void AddFile(string filePath, bool keepPath, bool subs, string source, ref int index)
		{
			string directory = "";
			string fileName = "";
			PathUtil.SplitPath(filePath, ref fileName, ref directory);
			ArchiveItem item = new ArchiveItem(this);
			item.SrcName = item.itemName = fileName;
			if (keepPath)
			{
				item.Path = directory;
			}
			else if (subs)
			{
				source = source.Replace('\\', '/');
				string sourceDirectory = "";
				string sourceFile = "";
				PathUtil.SplitPath(source, ref sourceFile, ref sourceDirectory);
				int position = directory.IndexOf(sourceDirectory);
				if (position >= 0)
				{
					position += sourceDirectory.Length;
					item.Path = directory.Substring(position);
				}
			}
			// An empty directory part means a relative file name, which is resolved against the
			// current directory at the time of the add.
			if (directory == "")
			{
				item.directoryPath = Directory.GetCurrentDirectory() + "\\";
			}
			else
			{
				item.directoryPath = Path.GetFullPath(directory);
			}
			item.directoryPath = item.directoryPath.Replace('\\', '/');
			try
			{
				// A path that disappears between enumeration and adding raises a warning with the
				// current Count as index, and it is not inserted.
				if (!File.Exists(filePath) && !Directory.Exists(filePath))
				{
					RaiseWarning(Count, new ZipException(ErrorCode.FileNotFound));
					return;
				}
			}
			catch
			{
				RaiseWarning(Count, new ZipException(ErrorCode.FileNotFound));
				return;
			}
			item.LoadFileMetadata(filePath);
			// Callers pass index by reference so that several files from one source keep their
			// order when inserted in the middle of the collection.
			archiveItems.Insert(index, item);
			index++;
		}

		private void AddStream(Stream source, ref int index)
		{
			ArchiveItem item = new ArchiveItem(this);
			item.UncompressedData = source;
			// The stream's Length is read immediately, so a stream that cannot seek fails here.
			item.Size = source.Length;
			if (source is FileStream)
			{
				item.Name = ((FileStream)source).Name;
				item.lastModified = File.GetLastWriteTime(((FileStream)source).Name);
			}
			else
			{
				item.lastModified = DateTime.Now;
			}
			archiveItems.Insert(index, item);
			index++;
		}
		#endregion

		#region Insert
		/// <summary>
		/// Inserts one or more items to the collection for later compression. <c>source</c> can contain comma separated
		/// file names.
		/// </summary>
		public void Insert(int index, string source)
		{
			InsertSource(index, source, includeSubs, excludePattern, preservePath);
		}

		private void InsertSource(int index, string source, bool subs, string exclude, bool keepPath)
		{
			if (index < 0 || index > Count) ThrowError(ErrorCode.ItemIndexOutOfRange);
			if (source == null) ThrowError(ErrorCode.SourceEmpty);
			ThreadSafe.InvokeAndWait(new AddItemsDelegate(this.AddItems), new object[] { source, null, null, subs, exclude, keepPath, index });
		}

		/// <summary>
		/// Inserts a stream item to the collection at the specified location.
		/// </summary>
		/// <param name="index">An item at the index will be replaced.</param>
		/// <param name="source">A value of the type <c>Stream</c></param>
		public void Insert(int index, Stream source)
		{
			if (index < 0 || index > Count) ThrowError(ErrorCode.ItemIndexOutOfRange);
			if (source == null) ThrowError(ErrorCode.SourceEmpty);
			ThreadSafe.InvokeAndWait(new AddItemsDelegate(this.AddItems), new object[] { "", source, null, false, "", false, index });
		}

		/// <summary>
		/// Inserts an item to the collection at the given location for later compression or encryption.
		/// </summary>
		/// <param name="index">An item at the index will be replaced.</param>
		/// <param name="value">A value of the type <c>ArchiveItem</c></param>
		[Description("To insert an item to the collection")]
		public void Insert(int index, ArchiveItem value)
		{
			if (index < 0 || index > Count) ThrowError(ErrorCode.ItemIndexOutOfRange);
			if (value == null) ThrowError(ErrorCode.SourceEmpty);
			ThreadSafe.InvokeAndWait(new AddItemsDelegate(this.AddItems), new object[] { "", null, value, false, "", false, index });
		}
		#endregion

		#region Remove
		/// <summary>
		/// Removes an item from the collection at the given index.
		/// </summary>
		/// <param name="index">An item at the index will be removed.</param>
		[Description("To remove an item from the collection at the given index. ")]
		public void RemoveAt(int index)
		{
			RemoveRange(index, 1);
		}
		/// <summary>
		/// Removes items in the collection at the given range of indices.
		/// </summary>
		/// <param name="index">index specifies the start index of the range.</param>
		/// <param name="count">count specifies the number of indices to remove.</param>
		[Description("To remove some items from the collection at a given range of indices. ")]
		public void RemoveRange(int index, int count)
		{
			// The whole range must lie inside the collection. For example, index 2 with count 3
			// requires at least 5 items.
			if (index < 0 || index >= Count || ((index + count - 1) >= Count)) ThrowError(ErrorCode.ItemIndexOutOfRange);
			ThreadSafe.InvokeAndWait(new RemoveItemsDelegate(this.RemoveItems), new object[] { index, count });
		}

		private void RemoveItems(int index, int count)
		{
			totalSize = 0;
			if (archiveFormat != Format.Zip) ThrowError(ErrorCode.GzipFormatCompressionNotSupported);
			archiveItems.RemoveRange(index, count);
		}
		#endregion

		#region Zip Implementation

		private void ZipArchive(string source, string destArchiveName, Stream destStream)
		{
			Stream output = null;
			try
			{
				if (archiveFormat != Format.Zip) ThrowError(ErrorCode.GzipFormatCompressionNotSupported);
				source = (source != null) ? source.Trim() : "";
				destArchiveName = (destArchiveName != null) ? destArchiveName.Trim() : "";
				// Self-extracting output always gets an .exe name, unless the name already
				// contains ".EXE" anywhere in it, compared in upper case.
				if (selfExtractConfiguration != null)
				{
					if (destArchiveName.ToUpper().LastIndexOf(".EXE") < 0) destArchiveName += ".exe";
				}
				// A non-empty source replaces the current collection for this call only; the
				// finally block clears it again afterwards.
				if (source.Length > 0)
				{
					Clear();
					AddItems(source, null, null, includeSubs, excludePattern, preservePath, Count);
				}
				if (destArchiveName.Length == 0 && destStream == null) ThrowError(ErrorCode.DestinationEmpty);
				if (destStream != null && !destStream.CanWrite) ThrowError(ErrorCode.DestinationNotWritable);
				// Spanning needs file volumes, so it cannot be combined with a destination stream.
				if (spanConfiguration != null && destStream != null) ThrowError(ErrorCode.DestStreamNotAllowedForZipWSpan);
				try
				{
					if (File.Exists(destArchiveName))
					{
						destArchiveName = new FileInfo(destArchiveName).FullName;
					}
				}
				catch
				{
					ThrowError(ErrorCode.InvalidFileName);
				}

				processedTotal = 0;
				output = destStream;
				string tempFileName = "";
				if (destStream == null && spanConfiguration != null && destArchiveName.Length > 0)
				{
					output = new ArchiveVolumeStream(spanConfiguration, this, destArchiveName);
				}
				else if (destStream != null)
				{
					output = destStream;
				}
				else if (destArchiveName.Length > 0)
				{
					// A plain file destination is written to a temporary file first and moved into
					// place at the end, so a failed zip never leaves a partial archive under the
					// target name.
					tempFileName = CreateTempFileName(Path.GetFileName(destArchiveName));
					output = PathUtil.OpenFile(tempFileName, FileMode.Create, FileAccess.ReadWrite, FileShare.None);
				}
				else
				{
					output = PathUtil.OpenFile(CreateTempFileName("stream"), FileMode.CreateNew, FileAccess.ReadWrite, FileShare.None);
				}

				if (selfExtractConfiguration != null) WriteSelfExtractorStub(destStream, output, tempFileName);

				// A volume label is written as one extra stored item that carries the volume-label
				// attribute bit. It is appended to the collection and stays there after the zip.
				if (volumeLabelText.Length > 0)
				{
					ArchiveItem labelItem = new ArchiveItem(this);
					labelItem.Attributes = FileAttributes.Archive | VolumeLabelAttribute;
					labelItem.Name = volumeLabelText;
					labelItem.CompressionMethod = CompressionMethod.Store;
					archiveItems.Add(labelItem);
				}

				if (scratchStream == null) scratchStream = new MemoryStream();
				else scratchStream.SetLength(0);

				ArrayList centralEntries = new ArrayList();
				ErrorCode result = ErrorCode.OK;
				for (int i = 0; i < Count; i++)
				{
					ZipEntryHeader entry = new ZipEntryHeader();
					entry.HeaderType = HeaderType.CentralDirEntry;
					// The local header offset is taken from the output position, so the output
					// stream must support Position.
					entry.CurrCDEntry.HeaderOffset = output.Position;
					entry.CurrCDEntry.DiskNumber = 0;
					entry.Encryption = Encryption.None;
					result = this[i].WriteItem(output, entry);
					// An abort stops the whole zip. Any other error skips the item: the output is
					// rewound to where the item started, so the next item overwrites the partial
					// bytes.
					if (result == ErrorCode.Abort) throw new ZipException(ErrorCode.Abort);
					if (result == ErrorCode.OK) centralEntries.Add(entry);
					else output.Position = entry.CurrCDEntry.HeaderOffset;
				}

				if (Count != 0) this[Count - 1].RaiseProgress(new ProgressEventArgs(Status.EndZip, this[Count - 1], this[Count - 1].Size));

				ZipEntryHeader endRecord = new ZipEntryHeader();
				endRecord.HeaderType = HeaderType.CentralDirEndRecord;
				// An archive with no written entries gets a central directory offset of 0.
				// Otherwise -1 marks the offset as not yet known until the first entry is written.
				if (centralEntries.Count == 0) endRecord.CDEndRecord.CentralDirOffset = 0;
				else endRecord.CDEndRecord.CentralDirOffset = -1;
				endRecord.ArchiveComment = comment;
				foreach (ZipEntryHeader entry in centralEntries)
				{
					ArchiveVolumeStream volumeStream = output as ArchiveVolumeStream;
					if (volumeStream != null)
					{
						// A central directory entry is never split across volumes. If it does not
						// fit in the space left, a new volume is started and the per-disk entry
						// count restarts.
						if (entry.HeaderSize > volumeStream.BytesLeftOnCurrentVolume)
						{
							endRecord.CDEndRecord.EntriesOnDisk = 0;
							volumeStream.StartNextVolume();
						}
						if (endRecord.CDEndRecord.CentralDirOffset == -1) endRecord.CDEndRecord.CentralDirDisk = volumeStream.CurrentVolume;
					}
					if (endRecord.CDEndRecord.CentralDirOffset == -1) endRecord.CDEndRecord.CentralDirOffset = output.Position;
					entry.Build(output);
					endRecord.CDEndRecord.CentralDirSize += entry.HeaderSize;
					endRecord.CDEndRecord.EntriesOnDisk++;
					endRecord.CDEndRecord.TotalEntries++;
				}

				ArchiveVolumeStream lastVolume = output as ArchiveVolumeStream;
				if (lastVolume != null)
				{
					// The end record is likewise kept whole on a single volume, and its disk
					// number is the volume it finally lands on.
					if (endRecord.HeaderSize > lastVolume.BytesLeftOnCurrentVolume) lastVolume.StartNextVolume();
					endRecord.CDEndRecord.DiskNumber = lastVolume.CurrentVolume;
				}
				endRecord.Build(output);

				// The self-extractor settings are appended after the end record as UTF-16 text
				// with one value per line, to be read back by the stub.
				if (selfExtractConfiguration != null)
				{
					string settings = string.Concat(new object[] {
						"SelfExtractConfiguration:", this.SelfExtractConfiguration.Caption, '\n',
						this.SelfExtractConfiguration.Path, '\n',
						this.SelfExtractConfiguration.EnablePath.ToString(), '\n',
						this.SelfExtractConfiguration.Overwrite.ToString(), '\n',
						this.SelfExtractConfiguration.EnableOverwrite, '\n',
						this.SelfExtractConfiguration.PreservePath, '\n',
						this.SelfExtractConfiguration.EnablePreservePath, '\n' });
					byte[] settingsBytes = Encoding.Unicode.GetBytes(settings);
					output.Write(settingsBytes, 0, settingsBytes.Length);
				}
				output.Flush();

				bool replacingOpenArchive = false;
				// The target is compared with the currently open archive file, ignoring case.
				// Overwriting it requires closing the open handle before the move.
				if (spanStream != null && spanStream.InnerStream is FileStream && ((FileStream)spanStream.InnerStream).Name.ToLower() == destArchiveName.ToLower())
				{
					replacingOpenArchive = true;
				}

				if (spanConfiguration == null && destStream == null)
				{
					if (replacingOpenArchive) spanStream.Close();
					output.Close();
					output = null;
					try
					{
						string targetDirectory = "";
						string targetFile = "";
						PathUtil.SplitPath(destArchiveName, ref targetFile, ref targetDirectory);
						// A missing target directory is created. An existing target file is
						// deleted only when the directory already exists, and only then is the
						// temporary file moved into place.
						if (targetDirectory.Length > 0 && !Directory.Exists(targetDirectory))
						{
							Directory.CreateDirectory(targetDirectory);
						}
						else if (File.Exists(destArchiveName))
						{
							File.Delete(destArchiveName);
						}
						File.Move(tempFileName, destArchiveName);
					}
					catch (Exception ex)
					{
						// On failure the temporary file is removed and the exception is rethrown.
						// Rethrowing with "throw ex" replaces the original stack trace.
						File.Delete(tempFileName);
						throw ex;
					}

					// After the open archive has been replaced, it is reopened from the new file,
					// and the per-item passwords are restored by position. This relies on the
					// reopened archive listing the items in the same order.
					if (replacingOpenArchive)
					{
						ArrayList passwords = new ArrayList();
						foreach (ArchiveItem item in this)
						{
							passwords.Add(item.passwordValue);
						}
						OpenArchive(destArchiveName, null);
						int passwordIndex = 0;
						foreach (ArchiveItem item in this)
						{
							item.passwordValue = passwords[passwordIndex++] as string;
						}
					}
				}
			}
			finally
			{
				if (source.Length > 0) Clear();
				if (scratchStream != null) scratchStream.Close();
				scratchStream = null;
				compressionChanged = false;
				// Only a file output that is still open here is closed and deleted. On success
				// output was already set to null after the move, so this cleans up only after a
				// failure.
				if (output != null && destStream == null && output is FileStream)
				{
					output.Close();
					File.Delete(((FileStream)output).Name);
				}
			}
		}

		private void WriteSelfExtractorStub(Stream destStream, Stream output, string tempFileName)
		{
			Stream stub = null;
			Assembly assembly = Assembly.GetExecutingAssembly();
			stub = assembly.GetManifestResourceStream("Briderix.PowerTCP.Zip.BriderixAttach.bin");
			byte[] buffer = new byte[8192];
			// The stub resource is copied in chunks, which assumes the resource is present in the
			// assembly.
			int read = stub.Read(buffer, 0, buffer.Length);
			while (read > 0)
			{
				output.Write(buffer, 0, read);
				read = stub.Read(buffer, 0, read);
			}
			stub.Close();
		}

		private string CreateTempFileName(string baseName)
		{
			string fileName = "";
			Random random = new Random();
			byte[] randomBytes = new byte[4];
			int attempts = 0;
			while (true)
			{
				attempts++;
				random.NextBytes(randomBytes);
				// The suffix is four Base64 characters from random bytes. GetFileName reduces a
				// suffix that contains '/' to its last part, and a suffix that becomes empty is
				// retried.
				string suffix = Convert.ToBase64String(randomBytes);
				suffix = suffix.Substring(0, 4);
				try
				{
					suffix = Path.GetFileName(suffix);
				}
				catch
				{
					continue;
				}
				if (suffix.Length == 0) continue;
				if (tempFileDirectory == null || tempFileDirectory.Length == 0)
				{
					tempFileDirectory = Path.GetTempPath();
				}
				fileName = tempFileDirectory + baseName + "_" + suffix;
				if (!File.Exists(fileName))
				{
					// For spanned output the name is checked with the ".z01" suffix added, which
					// is the name used for the first volume.
					if (spanConfiguration != null) fileName += ".z01";
					if (!File.Exists(fileName)) break;
				}
				// After 50 failed attempts to find an unused name, the method gives up with
				// TempFileNameError.
				if (attempts == 50) ThrowError(ErrorCode.TempFileNameError);
			}
			return fileName;
		}

		private void OnZipCompleted(object ignored, object state, ZipException currException)
		{
			ThreadSafe.RaiseEvent(endZipHandler, new EndEventArgs(currException, state), true);
		}

		#endregion

		#region Unzip Implementation

		private void UnzipArchive(string source, Stream srcStream)
		{
			source = (source != null) ? source.Trim() : "";
			if (source.Length > 0)
			{
				OpenArchive(source, null);
			}
			else if (srcStream != null)
			{
				OpenArchive("", srcStream);
			}
			processedTotal = 0;
			for (int i = 0; i < Count; i++)
			{
				try
				{
					// Extraction failures are reported per item as warnings, so one bad entry does
					// not stop the remaining entries from being extracted.
					this[i].CopyRawEntry(preservePath, overwrite, null);
				}
				catch (Exception ex)
				{
					RaiseWarning(i, ex);
				}
			}
			if (Count != 0) this[Count - 1].RaiseProgress(new ProgressEventArgs(Status.EndUnzip, this[Count - 1], this[Count - 1].Size));
			// An archive opened just for this unzip is cleared afterwards. Unzipping the already
			// loaded collection leaves it loaded.
			if (source.Length > 0 || srcStream != null) Clear();
			GC.Collect();
		}

		internal void OnUnzipCompleted(object ignored, object state, ZipException currException)
		{
			ThreadSafe.RaiseEvent(endUnzipHandler, new EndEventArgs(currException, state), true);
		}

		#endregion

		#region Event Raising

		internal void RaiseProgress(ProgressEventArgs e)
		{
			e.ItemIndex = IndexOfItem(e.Item);
			if (e.Status == Status.Unzipping || e.Status == Status.Zipping)
			{
				// The overall total is the bytes of completed items plus the current item's
				// progress, and an item is counted as completed once its processed bytes equal its
				// size. For example, after items of 100 and 200 bytes are done, 50 bytes into the
				// third item gives a total of 350.
				e.ProcessedTotalBytes = processedTotal + e.ProcessedItemBytes;
				if (e.ProcessedItemBytes == e.Item.Size) processedTotal += e.Item.Size;
				// A total of 0 marks the first event of an operation, which is reported as
				// BeginZip or BeginUnzip instead.
				if (e.ProcessedTotalBytes == 0)
				{
					if (e.Status == Status.Unzipping) e.Status = Status.BeginUnzip;
					else if (e.Status == Status.Zipping) e.Status = Status.BeginZip;
				}
			}
			// End events reset the running total so the next operation starts from zero, and they
			// report the full byte count.
			if (e.Status == Status.EndUnzip || e.Status == Status.EndZip)
			{
				processedTotal = 0;
				e.ProcessedTotalBytes = e.TotalBytes;
			}
			// Only the End events are passed true for the third argument, unlike the frequent
			// progress updates.
			ThreadSafe.RaiseEvent(progressHandler, e, e.Status == Status.EndUnzip || e.Status == Status.EndZip);
		}

		internal void RaiseDiskRequest(DiskEventArgs e)
		{
			ThreadSafe.RaiseEvent(diskHandler, e, true);
		}

		internal void RaiseWarning(int itemIndex, Exception exception)
		{
			ThreadSafe.RaiseEvent(exceptionHandler, new ExceptionEventArgs(itemIndex, exception), true);
		}

		internal void OnDiskRequest(object sender, DiskEventArgs e)
		{
			RaiseDiskRequest(e);
		}

		internal int IndexOfItem(ArchiveItem item)
		{
			for (int i = 0; i < Count; i++)
			{
				if (archiveItems[i] == item) return i;
			}
			return -1;
		}

		internal void ThrowError(ErrorCode code)
		{
			throw new ZipException(code);
		}

		internal void RequireEndUnzipHandler()
		{
			if (endUnzipHandler == null) throw new System.InvalidOperationException("BeginUnzip() used without providing an event handler.");
		}

		internal int FindLastFileIndex()
		{
			int index = Count - 1;
			for (; index >= 0; index--)
			{
				// This scans backward for the last item that is not a directory. It returns -1
				// when there are no items or when every item is a directory.
				if ((this[index].Attributes & FileAttributes.Directory) != FileAttributes.Directory) break;
			}
			return index;
		}

		#endregion

		#region Delegates

		private delegate void OpenArchiveDelegate(string zipArchiveName, Stream zipArchiveStream);
		private delegate void AddItemsDelegate(string source, Stream srcStream, ArchiveItem srcItem, bool includeSubs, string excludePattern, bool preservePath, int startIndex);
		private delegate void RemoveItemsDelegate(int index, int count);
		private delegate void ZipArchiveDelegate(string source, string destArchiveName, Stream destStream);
		private delegate void ZipCompletionDelegate(object ignored, object state, ZipException currException);
		private delegate void UnzipArchiveDelegate(string source, Stream srcStream);
		private delegate void UnzipCompletionDelegate(object ignored, object state, ZipException currException);

		#endregion

		char delimiter = ',';
		/// <summary>
		/// Set or Get the Delimiter used when adding files to the archive.
		/// </summary>
		[Browsable(true), Category("Archive"), Description("Set or Get the Delimiter used when adding files to the archive."), DefaultValue(',')]
		public char Delimiter
		{
			get { return delimiter; }
			set { delimiter = value; }
		}
	}
}
