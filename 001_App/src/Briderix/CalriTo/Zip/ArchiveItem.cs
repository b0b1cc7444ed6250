/*
 * Represents one entry of a zip or gzip archive and moves its data in both directions. To add an
 * entry, it takes its data from a disk file, a caller's stream or an existing archive entry, and
 * WriteItem writes the local header and data to the output, then fills the central-directory
 * header it is given. To extract, CopyRawEntry (or WriteDecompressedChunk for data arriving in
 * pieces) sends compressed bytes through a decrypting, inflating and CRC-counting stream chain
 * built by OpenDestinationStream. The chunk methods keep their progress in the c-prefixed fields
 * between calls, so one item's chunks must arrive in order and without other items' chunks mixed
 * in. Per-item settings hold -1 to mean "use the parent archive's default".
 */
namespace Briderix.CalriTo.Zip
{
    using App.Zip.Headers;
    using System;
    using System.ComponentModel;
    using System.IO;

    public class ArchiveItem
    {
        /// <summary>
        /// An empty value means the Password getter falls back to the parent archive's password.
        /// </summary>
        internal string passwordValue = string.Empty;
        /// <summary>
        /// Directory part of the source file's full path, with '/' separators; WriteItem opens
        /// directoryPath + name.
        /// </summary>
        internal string directoryPath;
        /// <summary>
        /// Set by Abort and polled by the copy loops in WriteItem and CopyRawEntry; each of those
        /// methods clears it when it starts.
        /// </summary>
        private bool cancelAsync = false;
        /// <summary>
        /// Holds the start of an item until its header can be parsed; non-null only between the
        /// first chunk of an item and a successful header load in WriteDecompressedChunk.
        /// </summary>
        private MemoryStream cBuffer = null;
        /// <summary>
        /// Top of the extraction chain returned by OpenDestinationStream; compressed bytes are
        /// written here, and null means no item is in progress.
        /// </summary>
        private Stream cInputStream = null;
        /// <summary>
        /// Output file opened by OpenDestinationStream; stays null when extracting into a caller's
        /// stream or for a directory entry.
        /// </summary>
        private FileStream cOutputStream = null;
        /// <summary>
        /// CRC-counting layer nearest the destination; its Position counts the decompressed bytes
        /// written so far and drives progress.
        /// </summary>
        private UtilityStream cStream = null;
        /// <summary>
        /// Number of compressed bytes of the current item already written into cInputStream; the
        /// item is complete when it equals the header's CompressedSize.
        /// </summary>
        private int cStreamSize = 0;
        /// <summary>
        /// Index of the last progress block reported, where a block is ProgressSize KB of
        /// decompressed output.
        /// </summary>
        private long cProgressBlocks = 0L;
        internal string itemName;
        private bool isAsyncOperation = false;
        private bool preservePathValue = false;
        /// <summary>
        /// Position of this entry's local header in the source archive stream; -1 after
        /// InternalInitialization, 0 for gzip.
        /// </summary>
        private long mOffset = 0L;
        private object myTag;
        private string name;
        /// <summary>
        /// Encryption chosen for this item when written; -1 means inherit
        /// ParentArchive.DefaultEncryption.
        /// </summary>
        private Encryption m_itemEncryption;
        /// <summary>
        /// Encryption of the data as it currently sits in the source archive; it decides which
        /// decryptor is used when reading.
        /// </summary>
        private Encryption m_sourceEncryption;
        /// <summary>
        /// Data to compress for a new item, or, during WriteItem, the reading chain built over the
        /// source archive entry.
        /// </summary>
        private Stream m_uncompressedDataStream;
        private EntryHeader m_header;
        private Archive m_parentArchive;
        /// <summary>
        /// Compression chosen for writing; -1 means inherit ParentArchive.DefaultCompressionMethod.
        /// </summary>
        private CompressionMethod m_itemCompressionMethod;
        /// <summary>
        /// Compression of the data already stored in the source archive; extraction inflates only
        /// when this is Deflate.
        /// </summary>
        private CompressionMethod m_sourceCompressionMethod;
        private Format m_format;
        /// <summary>
        /// Archive stream the entry is read from; when set, WriteItem copies or re-encodes the
        /// existing entry instead of reading a file.
        /// </summary>
        private ArchiveVolumeStream m_srcCompressedDataStream;

        /// <summary>
        /// Reads and writes the header attributes without the checks made by Attributes, so
        /// metadata loaded from disk or from the header can use any value.
        /// </summary>
        internal FileAttributes fileAttributes
        {
            get{ return m_header.FileAttribute; }
            set{ m_header.FileAttribute = value; }
        }

        [
        CategoryAttribute("ArchiveItem"),
        DefaultValueAttribute(0),
        DescriptionAttribute("The file attributes when this object represents a file. When this item object represents a non-file item, this property has no effect.")
        ]
        public FileAttributes Attributes
        {
            get
            {
                return m_header.FileAttribute;
            }

            set
            {
                // Attributes that cannot be stored with an entry are rejected; ReportException
                // throws a ZipException, so the header keeps its previous value.
                if ((value & FileAttributes.Compressed) == FileAttributes.Compressed || (value & FileAttributes.Device) == FileAttributes.Device || (value & FileAttributes.Encrypted) == FileAttributes.Encrypted
                    || (value & FileAttributes.NotContentIndexed) == FileAttributes.NotContentIndexed || (value & FileAttributes.Offline) == FileAttributes.Offline || (value & FileAttributes.ReparsePoint) == FileAttributes.ReparsePoint
                    || (value & FileAttributes.SparseFile) == FileAttributes.SparseFile || (value & FileAttributes.Temporary) == FileAttributes.Temporary)
                {
                    ReportException(ErrorCode.NotSupported);
                    return;
                }

                m_header.FileAttribute = value;
            }
        }

        [
        DescriptionAttribute("The name of the item. When the item is a file, it is the file name. When the item is a stream, it will be based on the default naming convention, that is, Streamxx, where xx is the index of the item in its parent Archive collection."),
        CategoryAttribute("ArchiveItem"),
        DefaultValueAttribute(null)
        ]
        public string Name
        {
            get
            {
                // An item with no attributes and an empty name, such as one built from a stream,
                // gets a name from its position in the parent archive, e.g. index 3 gives
                // "Stream3.orig".
                if (Attributes == (FileAttributes) 0 && this.itemName !=null && itemName.Length==0)
                {
                    int index = m_parentArchive.IndexOfItem(this);
                    return ("Stream" + index +   ".orig");
                }
                return itemName;
            }

            set
            {
                string name ="";
                // Only the last path segment is kept, e.g. "dir/sub/a.txt" becomes "a.txt"; a
                // value longer than 260 characters, or one that GetFileName rejects, throws
                // InvalidFileName.
                try{name = System.IO.Path.GetFileName(value);
                    if(value.Length>260) {ReportException(ErrorCode.InvalidFileName);}
                }
                catch{ReportException(ErrorCode.InvalidFileName);}
                
                // An empty result, such as from a value ending in a separator, raises a warning
                // through the parent archive and leaves the old name in place.
                if (name == null || name.Length ==0)
                {
                    CreateError(ErrorCode.ItemNameEmpty);
                    return;
                }
                this.itemName = name;
            }
        }

        /// <summary>
        /// Source file name split off by the file constructor; WriteItem treats a non-empty value
        /// as a sign that the data comes from disk.
        /// </summary>
        internal string SrcName
        {
            get{ return this.name; }
            set{ this.name = value; }
        }

        [
        CategoryAttribute("ArchiveItem"),
        DefaultValueAttribute(null),
        DescriptionAttribute("When this object represents a file item, this property is its path, which will be used when zipping or unzipping the item. ")
        ]
        public string Path
        {
            get
            {
                return m_header.Path;
            }
            set
            {
                string path ="";
                if(value !=null && value.Length>0)
                {
                    // The stored path is normalized to end with '/' and to use '/' only; e.g. if
                    // ConfigurePath leaves "docs" as it is, it is stored as "docs/", and a null or
                    // empty value is stored as "".
                    path = value.Trim();
                    PathUtil.ConfigurePath(ref path);
                    if (!PathUtil.EndsWithDirectorySeparator(path)
                    && path != string.Empty) path = path + '/';
                    
                    path = path.Replace('\\','/');
                }
                m_header.Path = path;
            }
        }

        [
        BrowsableAttribute(false),
        DefaultValueAttribute(null),
        DescriptionAttribute("Gets or Sets an object reference that can be used to associate this instance with any other.")
        ]
        public object Tag
        {
            get
            {
                return this.myTag;
            }
            set
            {
                this.myTag = value;
            }
        }

        [
        CategoryAttribute("ArchiveItem"),
        DefaultValueAttribute(null),
        DescriptionAttribute("The comment of the item. Note the difference from Archive.Comment")
        ]
        public string Comment
        {
            get
            {
                // The comment lives in a different header type for each format, so the header is
                // cast to the type that matches m_format.
                switch (m_format)
                {                   
                    case Format.Zip:
                        return ((ZipEntryHeader)m_header).ItemComment;
                    case Format.Gzip:
                        return ((GzipHeader)m_header).Comment;
                    default:
                        ReportException( ErrorCode.PropertyValueOutOfRange);
                        return "";
                }
                
            }
            set
            {
                switch (m_format)
                {
                    // Null becomes "" and other values are trimmed; any other format leaves the
                    // header unchanged.
                    case Format.Zip:
                        ((ZipEntryHeader)m_header).ItemComment = value != null ? value.Trim(): "";                        							
                        break;
                    case Format.Gzip:
                        ((GzipHeader)m_header).Comment = value != null ? value.Trim():"";                        
                        break;
                }
            }
        }

        [
        CategoryAttribute("ArchiveItem"),
        DefaultValueAttribute(0),
        DescriptionAttribute("The compressed data size of this item object")
        ]
        public long CompressedSize
        {
            get
            {
                return m_header.CompressedSize;
            }
        }

        private long m_compressedSize
        {
            get
            {
                return m_header.CompressedSize;
            }
            set
            {
                m_header.CompressedSize = value;
            }
        }

        [
        CategoryAttribute("ArchiveItem"),
        DefaultValueAttribute(0),
        DescriptionAttribute("The percentage of the compression")
        ]
        public int CompressionRatio
        {
            get
            {
                int ratio;
                // Gives the space saved as a whole percentage, e.g. Size 1000 and CompressedSize
                // 250 give 100 - 25 = 75; data that grew, such as 1000 to 1200, would give -20 and
                // is clamped to 0.
                if(CompressedSize ==0 || Size ==0) ratio = 0;
                else
                {
                    ratio = 100 - (int)((CompressedSize*100)/Size);
                    if(ratio <0) ratio=0;
                }
                return ratio;
            }
        }

        [
        CategoryAttribute("ArchiveItem"),
        DefaultValueAttribute(0),
        DescriptionAttribute("The checksum value. It is one of the most important characteristics used in data compression and decompression.")
        ]
        public long CRC
        {
            get
            {
                // ReportException throws for every code other than OK, so the default branch never
                // returns its 0.
                switch (m_format)
                {
                    case Format.Zip:
                        return ((ZipEntryHeader)m_header).CRC;
                    case Format.Gzip:
                        return ((GzipHeader)m_header).CRC;                        
                    default:
                        ReportException( ErrorCode.PropertyValueOutOfRange);
                        return 0;
                }
                
            }
        }

        /// <summary>
        /// Write-only view of the header CRC that routes to the header type of the current format.
        /// </summary>
        private long m_crc
        {        
            set
            {
                switch (m_format)
                {                 
                    case Format.Zip:
                        ((ZipEntryHeader)m_header).CRC = value;
                        break;
                    case Format.Gzip:
                        ((GzipHeader)m_header).CRC = value;
                        break;
                }
            }
        }

        [
        CategoryAttribute("ArchiveItem"),
        DefaultValueAttribute(-1),
        DescriptionAttribute("The start volume number that this object locates when spanned across multiple volumes")
        ]
        public int VolumeNumber
        {
            get
            {
                // Only zip headers record a volume; a gzip item always reports 0.
                if(m_format == Format.Zip)
                {
                    return ((ZipEntryHeader)m_header).VolumeNumber;
                }
                return 0;
            }
        }

        [
        CategoryAttribute("ArchiveItem"),
        DefaultValueAttribute(Encryption.None),
        DescriptionAttribute("The encryption algorithm selection. Please note that each item in a zip archive can have their own encryption method or passwrod specified")
        ]
        public Encryption Encryption
        {
            get
            {
                // -1 means "not set on this item"; reading it then requires a parent archive.
                if(m_itemEncryption!=(Encryption)(-1) ) return m_itemEncryption;
                return ParentArchive.DefaultEncryption;
            }
            set
            {
                // The accepted range is -1 to Triple, where -1 means inherit.
                if ((int)value < -1 || value > Encryption.Triple)
                {
                    ReportException( ErrorCode.PropertyValueOutOfRange);
                    return;
                }
                m_itemEncryption = value;
            }
        }

        /// <summary>
        /// Raw per-item value, which may be the -1 inherit marker, unlike the public Encryption
        /// getter.
        /// </summary>
        internal Encryption encryption
        {
            get
            {
                return m_itemEncryption;
            }
        }

        [
        CategoryAttribute("ArchiveItem"),
        DefaultValueAttribute(""),
        DescriptionAttribute("The encryption Password. Please note that each item in a zip archive can have their own encryption method or password specified")
        ]
        public string Password
        {
            get
            {
                if (passwordValue.Length != 0)
                    return passwordValue;
                return ParentArchive.Password;
            }
            set
            {
                // Longer passwords throw ArgumentException; null is stored as "", which makes the
                // item inherit the archive password again.
                if (value != null && value.Length > 128) throw new ArgumentException("Password must be no greater than 128 characters.");
                passwordValue = value != null ? value : "";
            }
        }

        [
        CategoryAttribute("ArchiveItem"),
        DefaultValueAttribute(null),
        DescriptionAttribute("DateTime, the date and time the last modification occurred")
        ]
        public DateTime LastModified
        {
            get
            {
                switch (m_format)
                {
                    case Format.Zip:
                        return ((ZipEntryHeader)m_header).LastModified;                        
                    case Format.Gzip:
                        return ((GzipHeader)m_header).LastModified;                        
                    default:
                        ReportException( ErrorCode.PropertyValueOutOfRange);
                        return DateTime.Now;
                }
            }
        }

        /// <summary>
        /// The setter routes to the header of the current format; with any other format the value
        /// is dropped.
        /// </summary>
        internal DateTime lastModified
        {
            get
            {
                return LastModified;                
            }
            set
            {
                switch (m_format)
                {
                    case Format.Zip:
                        ((ZipEntryHeader)m_header).LastModified =value;
                        break;
                    case Format.Gzip:
                        ((GzipHeader)m_header).LastModified = value;
                        break;
                }
            }
        }

        [
        CategoryAttribute("ArchiveItem"),
        DefaultValueAttribute(0),
        DescriptionAttribute("The uncompressed data size of the item")
        ]
        public long Size
        {
            get
            {
                return m_header.Size;
            }
            set
            {
                m_header.Size = value;
            }
        }

        /// <summary>
        /// Source data for a new item; WriteItem reads from it only if it is still readable.
        /// </summary>
        internal Stream UncompressedData
        {
            get
            {
                return this.m_uncompressedDataStream;
            }
            set
            {
                this.m_uncompressedDataStream = value;
            }
        }

        [
        DescriptionAttribute("The ArchiveItem string constructor.")
        ]
        public ArchiveItem(string fileName)
        {
            try
            {
                //if the src file does not exist, err.
                if (!File.Exists(fileName))
                    ReportException(ErrorCode.FileNotFound);
            }
            catch (Exception)
            {
                ReportException(ErrorCode.InvalidFileName);
            }           
            
            // Initialization must come first because it resets the header to null and the format
            // to Zip, which createHeader below reads.
            InternalInitialization();

            // The path is made absolute and uses '/' so that PathUtil can split it into name and
            // directoryPath.
            fileName = System.IO.Path.GetFullPath(fileName);
            fileName = fileName.Replace('\\','/');
            PathUtil.GetFileNameAndPath(fileName, ref this.name, ref this.directoryPath);
            this.m_header = createHeader(null);
            this.itemName = this.name;
            // Path is set after the header exists because the setter writes into m_header.
            this.Path = directoryPath;
            LoadFileMetadata(fileName);
        }

        /// <summary>
        /// Builds an empty header for m_format, marking zip headers as local headers; any other
        /// format returns null.
        /// </summary>
        private EntryHeader createHeader(Archive a)
        {
            EntryHeader header = null;
            switch (m_format)
            {
                case Format.Zip:
                    header = new ZipEntryHeader();
                    ((ZipEntryHeader)header).HeaderType = HeaderType.Local;
                    break;
                case Format.Gzip:
                    header = new GzipHeader();
                    break;
            }     
            return header;
        }

        
        /// <summary>
        /// Copies the attributes that the Attributes setter accepts, the last write time and the
        /// length of the file at fullpath into the header.
        /// </summary>
        internal void LoadFileMetadata(string fullpath)
        {
            FileInfo fi = new FileInfo(fullpath);
            FileAttributes attrs = fi.Attributes;
            // The header starts with no flags, so attributes outside the five copied below are
            // dropped.
            fileAttributes = (FileAttributes)0;
            //First set File Attributes
            if ((attrs & FileAttributes.Archive) == FileAttributes.Archive) fileAttributes = fileAttributes |FileAttributes.Archive;
            if ((attrs & FileAttributes.Directory) == FileAttributes.Directory) fileAttributes = fileAttributes |FileAttributes.Directory;
            if ((attrs & FileAttributes.Hidden) == FileAttributes.Hidden) fileAttributes = fileAttributes|FileAttributes.Hidden;
            if ((attrs & FileAttributes.System) == FileAttributes.System) fileAttributes = fileAttributes|FileAttributes.System;
            if ((attrs & FileAttributes.ReadOnly) == FileAttributes.ReadOnly) fileAttributes = fileAttributes|FileAttributes.ReadOnly;

            //Last modified time
            lastModified = fi.LastWriteTime;

            //size
            string fileName="";
            string filePath="";
            PathUtil.GetFileNameAndPath(fullpath, ref fileName, ref filePath);
            // Size is taken from the file only when the split yields a non-empty file name.
            // Otherwise it is 0.
            if(fileName !="") Size = fi.Length;
            else Size=0;
        
        }

        [
        DescriptionAttribute("The ArchiveItem Stream constructor.")
        ]
        public ArchiveItem(Stream source)
        {
            // The item has no parent archive yet; Size reads source.Length, so the stream must be
            // able to report its length.
            InternalInitialization();            
            
            this.m_header = createHeader(null);
            this.m_uncompressedDataStream = source;
            this.Size = source.Length;
            // A file stream takes its time from the file on disk; any other stream is stamped with
            // the current time.
            if (source is FileStream)
                lastModified = File.GetLastWriteTime(((FileStream)source).Name);
            else
                lastModified = DateTime.Now;
        }
        
        /// <summary>
        /// Creates an empty item for archive a; because both per-item settings are still -1 here,
        /// the source method and encryption take the archive defaults.
        /// </summary>
        internal ArchiveItem(Archive a)
        {
            InternalInitialization();
            this.m_parentArchive = a;            
            this.m_header = createHeader(a);
            this.m_sourceCompressionMethod = this.CompressionMethod;
            this.m_sourceEncryption = this.Encryption;
        }
        
        /// <summary>
        /// Wraps an entry read from a zip's central directory: the data starts at the recorded
        /// local-header offset in zipFileStr.
        /// </summary>
        internal ArchiveItem(ZipEntryHeader zh, ArchiveVolumeStream zipFileStr, Archive a)
        {
            InternalInitialization();
            this.m_parentArchive = a;
            this.m_header = zh;
            this.mOffset = zh.CurrCDEntry.HeaderOffset;
            this.m_srcCompressedDataStream = zipFileStr;

            this.m_sourceEncryption = zh.Encryption;
            this.itemName = zh.Name;
            // An AES entry stores its real compression method in the AES extra information, which
            // is read from there.
            switch (zh.CurrCDEntry.CompressionMethod)
            {
                case ZipConstants.DeflateMethod:
                    m_sourceCompressionMethod = CompressionMethod.Deflate;
                    break;
                case ZipConstants.StoredMethod:
                    m_sourceCompressionMethod = CompressionMethod.Store;
                    break;
                case ZipConstants.AesMethodId:
                    m_sourceCompressionMethod = (CompressionMethod)zh.AESInfo.ActualCompressionMethod;
                    break;
                default:
                    ReportException(ErrorCode.CompressionMethodNotSupported);
                    break;
            }

            // These go through the public setters, so a source method other than Store or Deflate
            // throws here.
            this.Encryption = m_sourceEncryption;
            this.CompressionMethod = m_sourceCompressionMethod;
            this.Comment = zh.CurrCDEntry.Comment;
        }
            
        /// <summary>
        /// Wraps a gzip member; the format is set first so that the Comment setter below casts to
        /// GzipHeader.
        /// </summary>
        internal ArchiveItem(GzipHeader zh, ArchiveVolumeStream zipFileStr, Archive a)
        {
            InternalInitialization();
            this.m_format = Format.Gzip;
            this.m_parentArchive = a;
            this.m_header = zh;
            this.m_srcCompressedDataStream = zipFileStr;
            this.m_sourceCompressionMethod = zh.CompressionMethod;
            this.Comment= zh.Comment;
            m_crc = zh.CRC;
            // The gzip header is read from the start of the source stream when the item is
            // extracted.
            this.mOffset = 0;
        }
      
        /// <summary>
        /// Extracts items from data that arrives in pieces: buffer[offset..offset+count) is
        /// consumed, and offset and count are moved past the bytes this item used, so the caller
        /// can pass the rest to the next item; returns true once the item is complete.
        /// </summary>
        internal bool WriteDecompressedChunk(byte[] buffer, ref int offset, ref int count)
        {
            // With no header buffer and no open output, this chunk begins a new item.
            if(cBuffer ==null && cInputStream ==null)
            {
                cBuffer = new MemoryStream();
                cStreamSize = 0;
                this.cProgressBlocks = 0L;
            }

            if (cBuffer != null)
            {
                // pos is the number of bytes buffered before this chunk, because a failed load
                // leaves Position at Length.
                long pos = cBuffer.Position;
                cBuffer.Write(buffer, offset, count);
                cBuffer.Position = 0;
                if (this.Format == Format.Zip)
                {
                    ((ZipEntryHeader)m_header).HeaderType = HeaderType.Local;
                }
                // Load is retried from the buffer start on every call until the whole header has
                // arrived.
                if (!m_header.Load(cBuffer))
                {
                    cBuffer.Position = cBuffer.Length;
                    count =0;
                    return false; //buffer not enough, need more to complete an Item's head.
                }

                this.itemName = m_header.Name;
                if (m_header is ZipEntryHeader)
                {
                    ZipEntryHeader zHeader = (ZipEntryHeader)m_header;
                    //check compression method
                    switch (zHeader.CurrLocalHeader.CompressionMethod)
                    {
                        case ZipConstants.DeflateMethod:
                            m_sourceCompressionMethod = CompressionMethod.Deflate;
                            break;
                        case ZipConstants.StoredMethod:
                            m_sourceCompressionMethod = CompressionMethod.Store;
                            break;
                        case ZipConstants.AesMethodId:
                            m_sourceCompressionMethod = (CompressionMethod)zHeader.AESInfo.ActualCompressionMethod;
                            break;
                        default:
                            ReportException(ErrorCode.CompressionMethodNotSupported);
                            break;
                    }
                }
                
                //assign OutputStream
                this.preservePathValue = ParentArchive.PreservePath;
                cInputStream = OpenDestinationStream(null, ref this.cOutputStream, ref this.cStream, ParentArchive.Overwrite);
                // Only the header bytes that came from this chunk are consumed, e.g. 20 bytes
                // already buffered, a 46-byte header and a 100-byte chunk give 46 - 20 = 26,
                // leaving offset + 26 and count 74 for compressed data.
                offset += System.Convert.ToInt32(cBuffer.Position - pos);
                count -= System.Convert.ToInt32(cBuffer.Position - pos);

                // Dropping the buffer makes later calls go straight to data writing until the item
                // ends.
                this.cBuffer = null;
                this.cProgressBlocks = 0;
                this.RaiseProgress(new ProgressEventArgs(Status.Unzipping, this, 0));
                // A directory entry has no data, so the next call starts the next item.
                if (cInputStream ==null) return true;//directory entry, nothing to write.
            }
            
            // Never writes past the item's compressed size, so any bytes of the following item
            // stay in the caller's buffer.
            int cnt = (int)Math.Min(m_header.CompressedSize - cStreamSize, count);
            
            cInputStream.Write(buffer, offset, cnt );
            cStreamSize += cnt;
            count -= cnt;
            offset += cnt;
            if (cStreamSize == m_header.CompressedSize) //Complete extraction one Item
            {
                cInputStream.Flush();
                cInputStream.Close();    
                if (cOutputStream != null)                
                {
                    cOutputStream.Close();
                    File.SetLastWriteTime(cOutputStream.Name, this.lastModified);
                    File.SetAttributes(cOutputStream.Name, this.fileAttributes);
                }

                // Only unencrypted and Standard-encrypted items get a CRC from the output chain,
                // so a mismatch is only acted on for those.
                if (cStream.Crc != this.CRC)
                {
                    if (m_sourceEncryption == Encryption.None || m_sourceEncryption == Encryption.Standard)
                        throw new ZipException(ErrorCode.CRCMismatch);
                }
                RaiseProgress( new ProgressEventArgs(Status.Unzipping, this, cStream.Position));
                cInputStream =null;
                cOutputStream = null;
                cStream = null;
            }
            else if (cStream.Position / ParentArchive.ProgressSize / 1024 != cProgressBlocks)
            {
                RaiseProgress(new ProgressEventArgs(Status.Unzipping, this, cStream.Position));
                cProgressBlocks = cStream.Position / ParentArchive.ProgressSize / 1024;
            }
            return (cStreamSize == m_header.CompressedSize);
        }
        
         
        /// <summary>
        /// Same chunked writing as WriteDecompressedChunk, but for callers that have already loaded
        /// the header; destStream, when not null, receives the decompressed data instead of a file
        /// under the destination directory.
        /// </summary>
        internal bool WriteUnzipChunkToStream(System.IO.Stream destStream, byte[] buffer, ref int offsetInBuffer,
            ref int cnt, Overwrite overwrite)
        {
            // The first call for an item builds the destination chain and resets the per-item
            // counters.
            if (this.cInputStream == null) //if cInputStream ==null, create output stream.
            {
                this.cInputStream = OpenDestinationStream(destStream, ref this.cOutputStream, ref this.cStream, overwrite);
                this.cStreamSize = 0;
                this.cProgressBlocks = 0;
                RaiseProgress(new ProgressEventArgs(Status.Unzipping, this, 0));
                if (cInputStream == null) return true; //directory entry, nothing to write.
            }
                        
            int cBytes = (int)Math.Min(m_header.CompressedSize - cStreamSize, cnt);
            
            cInputStream.Write(buffer, offsetInBuffer, cBytes);
            cStreamSize += cBytes;
            cnt -= cBytes;
            offsetInBuffer += cBytes;
            if (cStreamSize == m_header.CompressedSize) //Complete extraction one Item
            {
                cInputStream.Flush();
                // The chain is closed and the file's time and attributes are set only when this
                // item opened its own file; a caller's stream is only flushed.
                if (cOutputStream != null)                
                {
                    cInputStream.Close();
                    File.SetLastWriteTime(cOutputStream.Name, this.lastModified);
                    File.SetAttributes(cOutputStream.Name, this.fileAttributes);
                }

                if (cStream.Crc != this.CRC)
                {
                    if (m_sourceEncryption == Encryption.None || m_sourceEncryption == Encryption.Standard)
                        throw new ZipException(ErrorCode.CRCMismatch);
                }

                RaiseProgress(new ProgressEventArgs(Status.Unzipping, this, cStream.Position));
                cInputStream = null;
                cOutputStream = null;
                cStream = null;
            }
            else if (cStream.Position / ParentArchive.ProgressSize / 1024 != cProgressBlocks)
            {
                RaiseProgress(new ProgressEventArgs(Status.Unzipping, this, cStream.Position));
                cProgressBlocks = cStream.Position / ParentArchive.ProgressSize / 1024;
            }
            return (cStreamSize == m_header.CompressedSize);
            
        }
        
         
        /// <summary>
        /// Closes the readable source streams and then resets all per-item state, including the
        /// header, format and inherit markers.
        /// </summary>
        internal void ReleaseStreams()
        {
            if (this.m_srcCompressedDataStream !=null && m_srcCompressedDataStream.CanRead)            
                this.m_srcCompressedDataStream.Close();
            this.m_srcCompressedDataStream = null;
            if (this.m_uncompressedDataStream != null && m_uncompressedDataStream.CanRead)            
                this.m_uncompressedDataStream.Close();
            this.m_uncompressedDataStream = null;
            InternalInitialization();
        }
               
        [
        DescriptionAttribute("To decompresses the data this object represents. The destination is a directory. ")
        ]
        public void Unzip(string destination, bool preservePath, Overwrite overwrite)
        {
            // Makes RaiseProgress report this item's size as the total and mark its completion.
            isAsyncOperation = true;
            // OpenDestinationStream reads the target folder from the parent archive, so it is
            // stored there before the worker runs.
            this.ParentArchive.DestinationDirectory= destination;
            UnzipWorker del = new UnzipWorker(CopyRawEntry);
            // CopyRawEntry runs through the archive's ThreadSafe helper with preservePath,
            // overwrite and no destination stream.
            ParentArchive.ThreadSafe.InvokeEnd(del, new object[]{preservePath, overwrite, null});

        }

        [
        DescriptionAttribute("To begin an asynchronous Unzip operation.")
        ]
        public IAsyncResult BeginUnzip(string destination, bool preservePath, Overwrite overwrite, Object state)
        {
            // The asynchronous form finishes through OnUnzipCompleted, which forwards to the
            // parent archive.
            ParentArchive.RequireEndUnzipHandler();
            isAsyncOperation = true;
            this.ParentArchive.DestinationDirectory= destination;
            UnzipWorker del = new UnzipWorker(CopyRawEntry);
            UnzipCompletedHandler endDel = new UnzipCompletedHandler(OnUnzipCompleted);
            return ParentArchive.ThreadSafe.BeginInvoke(del, endDel, preservePath, new object[]{overwrite, state});
        }
        

        [
        DescriptionAttribute("To decompresses the data this object represents. The destination is a stream. ")
        ]
        public void Unzip(System.IO.Stream destination)
        {
            // No destination directory is set, because with a destination stream
            // OpenDestinationStream writes straight into that stream.
            isAsyncOperation = true;
            UnzipWorker del = new UnzipWorker(CopyRawEntry);
            ParentArchive.ThreadSafe.InvokeEnd(del, new object[]{null, null, destination});
        }
        
        [
        DescriptionAttribute("To begin an asynchronous Unzip operation.")
        ]
        public IAsyncResult BeginUnzip(System.IO.Stream destination, Object state)
        {
            ParentArchive.RequireEndUnzipHandler();
            isAsyncOperation = true;
            UnzipWorker del = new UnzipWorker(CopyRawEntry);
            UnzipCompletedHandler endDel = new UnzipCompletedHandler(OnUnzipCompleted);
            return ParentArchive.ThreadSafe.BeginInvoke(del, endDel, null, new object[]{null,destination,state});
        }
        
        internal EntryHeader Header
        {
            get
            {
                return m_header;
            }            
        }

        internal Archive ParentArchive
        {
            get
            {
                return m_parentArchive;
            }
            set
            {
                this.m_parentArchive = value;
            }
        }

        public CompressionMethod CompressionMethod
        {
            get
            {
                // -1 means inherit ParentArchive.DefaultCompressionMethod.
                if (m_itemCompressionMethod!=(CompressionMethod)(-1)) return m_itemCompressionMethod;
                return ParentArchive.DefaultCompressionMethod;
            }
            set
            {
                // Only Store and Deflate can be chosen for writing; other values throw.
                switch(value)
                {
                    case CompressionMethod.Store:
                    case CompressionMethod.Deflate:
                        m_itemCompressionMethod = value;
                        break;
                    default:
                        ReportException(ErrorCode.PropertyValueOutOfRange);
                        break;
                }
            }
        }
                
        internal Format Format
        {
            get
            {
                return m_format;
            }
            set
            {
                // The value must lie between Zip and Gzip; a change of format replaces a header of
                // the wrong type with a new empty one, dropping values set on the old header.
                if (value < Format.Zip || value > Format.Gzip)
                {
                    ReportException(ErrorCode.PropertyValueOutOfRange);
                    return;
                }
                this.m_format = value;
                switch (m_format)
                {
                    case Format.Zip:
                        if (!(m_header is ZipEntryHeader))
                        {
                            m_header = createHeader(m_parentArchive);
                        }
                        break;
                    case Format.Gzip:
                        if (!(m_header is GzipHeader))
                        {
                            m_header = createHeader(m_parentArchive);
                        }
                        break;
                }
            }
        }

        internal ArchiveVolumeStream SrcCompressedDataStream
        {
            get
            {
                return this.m_srcCompressedDataStream;
            }
            set
            {
                m_srcCompressedDataStream = value;
            }
        }

        /// <summary>
        /// Sets the state every constructor and ReleaseStreams start from; m_header is set to null,
        /// so callers must assign a header afterward.
        /// </summary>
        private void InternalInitialization()
        {
            m_uncompressedDataStream = null;
            mOffset = -1;
            this.m_format = Format.Zip;
            // -1 marks the encryption as inherited from the archive.
            m_itemEncryption = (Encryption)(-1);
            // Both methods are reset to -1, which is used as the "inherit" marker tested in the
            // getter.
            m_sourceCompressionMethod = m_itemCompressionMethod = (CompressionMethod)(-1);
            this.myTag = null;
            this.directoryPath="";
            this.itemName ="";
            this.m_header = null;
            this.cBuffer = null;
            this.cInputStream = null;
            this.cOutputStream = null;
            this.cStreamSize = 0;
        }
   
        
        // The last byte of the standard encryption header, read from the local header that was just loaded: with
        // bit 3 of its flags set, the DOS time's high byte.
        private byte PasswordCheck
        {
            get
            {
                LocalFileHeader local = ((ZipEntryHeader)m_header).CurrLocalHeader;
                return (byte)((local.Flags & 8) != 0 ? local.LastModTime >> 8 : m_header.CRC >> 24);
            }
        }

        /// <summary>
        /// Writes this item as a local header plus data to oStream and fills the central-directory
        /// header zh; returns OK, Abort after cancellation, or an open error.
        /// </summary>
        internal ErrorCode WriteItem(Stream oStream, ZipEntryHeader zh)
        {
            ErrorCode ret = ErrorCode.OK;
            this.cancelAsync = false;
            bool isFile;
            Stream inStream = null;
            FileStream tempStream = null;
            byte[] buffer = new byte[8192];
            
            // The item must belong to its parent archive; otherwise a warning is raised and
            // nothing is written.
            int thisIndex = m_parentArchive.IndexOfItem(this);
            if(thisIndex == -1) 
            {
                CreateError(ErrorCode.ItemIndexOutOfRange );
                return ErrorCode.ItemIndexOutOfRange;
            }
            ZipEntryHeader zlh = (ZipEntryHeader)m_header;
            zlh.Name = zh.Name = Name;
            zlh.HeaderType  = HeaderType.Local;
            
            zh.Encryption = this.m_sourceEncryption;
            // A directory holds no data to encrypt, so it is not marked encrypted.
            zlh.Encryption= zh.Encryption = (this.Attributes & FileAttributes.Directory) == FileAttributes.Directory ? Encryption.None : this.Encryption;
            zlh.HeaderType = HeaderType.Local;
            long originalCS = oStream.Position;
            // Data is written when there is a source file that is not a directory, a readable data
            // stream or a source archive entry; otherwise only the header is written.
            if (this.name != null && name.Length > 0 && (this.Attributes & FileAttributes.Directory) !=FileAttributes.Directory
                || (this.m_uncompressedDataStream != null && m_uncompressedDataStream.CanRead) || this.m_srcCompressedDataStream !=null)
            {
                // isFile records whether this method opened a stream that it must close (and
                // delete, for a temporary file) at the end.
                isFile = false;
                long unCompressedSize = 0;
                bool sameEncyptMethod=false, sameCompType=false;
                if (this.m_srcCompressedDataStream != null)
                {
                    // Raw bytes can be reused only if the compression is unchanged and the archive
                    // has not flagged a compression change; reuse without decryption also needs
                    // the same encryption.
                    if (this.CompressionMethod == this.m_sourceCompressionMethod && !this.ParentArchive.compressionChanged )
                    {
                        sameCompType = true;
                        if (this.Encryption == m_sourceEncryption)
                            sameEncyptMethod = true;
                    }
                    
                    this.m_srcCompressedDataStream.Position = mOffset;
                    m_uncompressedDataStream = this.m_srcCompressedDataStream;
                    // Loading the local header leaves the position at the start of the entry's
                    // data, which is then read only up to its compressed size.
                    this.m_header.Load(this.m_uncompressedDataStream);
                    m_uncompressedDataStream = new UtilityStream(m_uncompressedDataStream, false, zlh.CompressedSize);
                    // Same method and encryption: the stored bytes are copied as they are.
                    if (sameEncyptMethod) unCompressedSize = m_header.CompressedSize;
                    else if (sameCompType)
                    {
                        // Only the encryption changes: the data is decrypted but not inflated, and
                        // the byte count excludes the encryption header and authentication code.
                        unCompressedSize = m_header.CompressedSize - PathUtil.GetEncryptionHeaderSize(m_sourceEncryption) - PathUtil.GetAuthenticationCodeSize(m_sourceEncryption);
                        if (m_sourceEncryption == Encryption.Standard)
                            m_uncompressedDataStream = new ZipDecryptingStream(m_uncompressedDataStream, this.Password, PasswordCheck);
                        else if (m_sourceEncryption != Encryption.None)
                            m_uncompressedDataStream = new AesDecryptingStream(m_uncompressedDataStream, m_sourceEncryption, this.Password);
                    }
                    else
                    {
                        // The compression changes: the data is decrypted and inflated, so Size
                        // decompressed bytes are read.
                        unCompressedSize = m_header.Size;
                        if (m_sourceEncryption == Encryption.Standard)
                            m_uncompressedDataStream = new ZipDecryptingStream(m_uncompressedDataStream, this.Password, PasswordCheck);
                        else if (m_sourceEncryption != Encryption.None)
                            m_uncompressedDataStream = new AesDecryptingStream(m_uncompressedDataStream, m_sourceEncryption, this.Password);
                        if (this.m_sourceCompressionMethod == Briderix.CalriTo.Zip.CompressionMethod.Deflate)
                            m_uncompressedDataStream = new InflatingStream(m_uncompressedDataStream, false);
                    }
                    
                    
                }
                else if(m_uncompressedDataStream ==null || !m_uncompressedDataStream.CanRead)
                {
                    // Data comes from the source file on disk.
                    m_uncompressedDataStream = PathUtil.OpenFile(this.directoryPath + name, FileMode.Open, FileAccess.Read, FileShare.Read);
                    if (m_uncompressedDataStream == null) 
                    {
                        CreateError(ErrorCode.FileOpenError);
                        return ErrorCode.FileOpenError;                        
                    }
                    unCompressedSize = m_uncompressedDataStream.Length;
                    isFile = true;
                }
                else if(m_uncompressedDataStream !=null && m_uncompressedDataStream.CanRead)
                {
                    unCompressedSize = m_uncompressedDataStream.Length;
                }
                if (m_uncompressedDataStream !=null)
                {
                    // For volume output the data is staged first, in memory or in a temporary file
                    // above MaxMemoryStreamSize KB, because the header is written ahead of it once
                    // its size is known.
                    if (oStream is ArchiveVolumeStream)
                    {
                        if(m_uncompressedDataStream.Length > this.ParentArchive.MaxMemoryStreamSize *1024)
                        {
                            inStream = new FileStream(System.IO.Path.GetTempFileName(), FileMode.Create, 
                                FileAccess.ReadWrite, FileShare.None);
                        }
                        else 
                        {
                            inStream = new MemoryStream();
                        }
                    }
                    else 
                    {
                        // For a plain stream, room for the local header is skipped and the data
                        // goes straight into the output; the header is written into that room at
                        // the end.
                        inStream = oStream;
                        inStream.Position += zlh.HeaderSize;
                    }
                    Stream cmpStream =inStream;
                    long beginPos = cmpStream.Position;
                    if (!sameEncyptMethod && Encryption != Encryption.None)
                    {
                        if (Encryption == Encryption.Standard)
                        {
                            // Standard encryption needs the CRC before any data is written, so an
                            // unknown CRC is computed first; a stream that cannot seek is copied
                            // to a temporary file while the CRC is counted, and that file becomes
                            // the source.
                            if (CRC == 0)
                            {
                                if (m_uncompressedDataStream.CanSeek)
                                    m_crc = UtilityStream.CalculateCRC(m_uncompressedDataStream);
                                else
                                {
                                    tempStream = new FileStream(System.IO.Path.GetTempFileName(), FileMode.Create, FileAccess.ReadWrite, FileShare.None);
                                    UtilityStream stream = new UtilityStream(m_uncompressedDataStream, true, 0);
                                    int cnt = stream.Read(buffer, 0, buffer.Length);
                                    while (cnt > 0)
                                    {
                                        tempStream.Write(buffer, 0, cnt);
                                        cnt = stream.Read(buffer, 0, buffer.Length);
                                    }
                                    m_crc = stream.Crc;
                                    tempStream.Position =0;
                                    m_uncompressedDataStream = tempStream;
                                    isFile = true;
                                }
                            }
                            cmpStream = new ZipEncryptingStream(cmpStream, this.Password, CRC);
                        }
                        else
                            cmpStream = new AesEncryptingStream(cmpStream, Encryption, this.Password);
                    }
                                        
                    // The compressor wraps the encryptor, so data is compressed first and then
                    // encrypted; an empty item is not deflated.
                    if (!sameCompType && this.CompressionMethod == CompressionMethod.Deflate && Size >0)
                        cmpStream = new CompressingStream(cmpStream, this.ParentArchive.CompressionLevel, false);
                                        
                    ProgressEventArgs pe = new ProgressEventArgs(Status.Zipping, this, 0);
                    this.RaiseProgress(pe);
                    pe.Status = Status.Zipping;
                    long bytesTransferred =0;
                    
                    UtilityStream cmpStream2 = null;
                    // An unencrypted item with no CRC yet gets it counted while the data is read.
                    if (Encryption == Encryption.None && CRC == 0)                    
                        m_uncompressedDataStream = cmpStream2 = new UtilityStream( m_uncompressedDataStream, true, 0);

                    // Reads are capped by the remaining byte count, so a source archive entry is
                    // never read beyond its data.
                    int readCnt = m_uncompressedDataStream.Read(buffer, 0, (int)Math.Min(buffer.Length, unCompressedSize));
                    while (!this.cancelAsync && readCnt > 0)
                    {
                        pe.ProcessedItemBytes += readCnt;
                        unCompressedSize -= readCnt;
                        
                        // Progress is raised at each ProgressSize-KB step, except for the last
                        // block, which the call after the loop reports.
                        if (unCompressedSize > 0 && pe.ProcessedItemBytes / ParentArchive.ProgressSize / 1024 != bytesTransferred)
                        {
                            this.RaiseProgress(pe);
                            bytesTransferred = pe.ProcessedItemBytes / ParentArchive.ProgressSize / 1024;
                        }
                        cmpStream.Write(buffer, 0, readCnt);
                        readCnt = m_uncompressedDataStream.Read(buffer, 0, (int)Math.Min(buffer.Length, unCompressedSize));
                    }
                    cmpStream.Flush();
                    this.RaiseProgress(pe);
                    if(cmpStream2 !=null) m_crc =cmpStream2.Crc;
                    // The compressed size is what the output grew by, encryption header and
                    // authentication code included.
                    m_compressedSize = (inStream.Position - beginPos);
                    if (cancelAsync) ret = ErrorCode.Abort;
                }

                if (isFile == true) //cur open the file then close it
                {
                    m_uncompressedDataStream.Close();
                    if(tempStream !=null)
                        File.Delete(tempStream.Name);
                    m_uncompressedDataStream =null;
                }
                if (ret != ErrorCode.OK) return ret;
            }

            zlh.Name = Name;
            zlh.CurrLocalHeader.CompressionMethod = (int)CompressionMethod;
            if (oStream is ArchiveVolumeStream)
            {
                ArchiveVolumeStream ts = (ArchiveVolumeStream)oStream;

                // A header that does not fit on the current volume is moved to the next one, so
                // the central-directory offset and disk number point at a whole header.
                if (zlh.HeaderSize > ts.BytesLeftOnCurrentVolume)
                    ts.StartNextVolume();

                zh.CurrCDEntry.HeaderOffset = ts.CurrentOffset;
                zh.CurrCDEntry.DiskNumber = ts.CurrentVolume;
                zlh.Build(oStream);
                if (inStream != null)
                {
                    inStream.Position = 0;
                    int cnt = inStream.Read(buffer, 0, buffer.Length);
                    while (cnt > 0)
                    {
                        oStream.Write(buffer, 0, cnt);
                        cnt = inStream.Read(buffer, 0, buffer.Length);
                    }
                    if (inStream is FileStream)
                    {
                        string tempName = ((FileStream)inStream).Name;
                        inStream.Close();
                        File.Delete(tempName);
                    }
                }
            } 
            else
            {
                // Writes the header into the room reserved earlier, then moves past the data to
                // the end of this item.
                oStream.Position = originalCS;
                zlh.Build(oStream);
                oStream.Position +=CompressedSize;
            }
            // The central-directory entry copies the final values from the local header.
            zh.CurrCDEntry.CompressedSize = CompressedSize;
            zh.CurrCDEntry.Crc32 = CRC;
            zh.CurrCDEntry.UncompressedSize = Size;
            zh.CurrCDEntry.CompressionMethod = (int)CompressionMethod;
            zh.FileAttribute = m_header.FileAttribute;
            zh.LastModified = m_header.LastModified;
            zh.Name = Name;
            zh.ItemComment = Comment;            
            zh.Path = Path;
            zlh.HeaderType = HeaderType.Local; 
            return ret;
        }

        /// <summary>
        /// Requests that a running WriteItem or CopyRawEntry stop after its current block.
        /// </summary>
        internal void Abort(){cancelAsync = true;}

        /// <summary>
        /// Throws a ZipException for any code other than OK; unlike CreateError, it stops the
        /// current operation.
        /// </summary>
        private void ReportException(ErrorCode error)
        {
            if(error != ErrorCode.OK) throw new ZipException(error);
        }

        /// <summary>
        /// Extracts this item from its source archive into destStream, or under the parent's
        /// destination directory when destStream is null.
        /// </summary>
        internal void CopyRawEntry(bool preservePath, Overwrite overwrite, 
            Stream destStream)
        {    
            
            try
            {
                cancelAsync = false;
                this.preservePathValue = preservePath;
                if (destStream !=null && !destStream.CanWrite) throw new ZipException(ErrorCode.DestinationNotWritable);
                if(this.m_srcCompressedDataStream == null) throw new ZipException(ErrorCode.SourceEmpty);
                if(this.m_format ==Format.Zip) ((ZipEntryHeader)m_header).HeaderType = HeaderType.Local;
                // The data is reached by seeking to the local header and loading it, which leaves
                // the position at the start of the compressed data.
                m_srcCompressedDataStream.Position = mOffset;
                if(!this.m_header.Load(m_srcCompressedDataStream)) throw new ZipException(ErrorCode.LocalHeaderSignatureNotFound);
                
                byte[] buffer = new byte[8192];
                long comp = this.m_header.CompressedSize;
                int cnt = m_srcCompressedDataStream.Read(buffer, 0, (int)Math.Min(buffer.Length, comp));
                // The first pass runs even when no bytes were read, so an empty file or a
                // directory entry still gets its destination created.
                do 
                {
                    comp -= cnt;
                    // Every chunk is a fresh buffer, so writing starts at offset 0.
                    int offset =0;
                    this.WriteUnzipChunkToStream(destStream, buffer, ref offset, ref cnt, overwrite);
                    cnt = m_srcCompressedDataStream.Read(buffer, 0, (int)Math.Min(buffer.Length, comp));
                }while (!cancelAsync && cnt > 0);
                
                // On cancel the partial output file is closed and the chunk state cleared before
                // Abort is thrown.
                if (cancelAsync)
                {
                    if (cOutputStream != null) cOutputStream.Close();
                    cInputStream = null;
                    cOutputStream = null;
                    cStream = null;
                    throw new ZipException(ErrorCode.Abort);
                }
            }
            finally
            {
                this.isAsyncOperation = false;
            }
        }

        /// <summary>
        /// Builds the chain that extraction writes compressed bytes into: decryptor, then inflater,
        /// then a CRC-counting layer, then the file or destStream; returns null for a directory
        /// entry, after making the directory.
        /// </summary>
        internal Stream OpenDestinationStream(Stream destStream, ref FileStream outputFileStream, ref UtilityStream cStream,
            Overwrite overwrite)
        {
            try
            {
                Stream outStream =null;
                if (destStream == null)
                {
                    string destDir = ParentArchive.DestinationDirectory.Trim();
                    if (destDir.Length == 0) ReportException(ErrorCode.DestinationEmpty);
                    destDir = System.IO.Path.GetFullPath(destDir);
                    destDir = destDir.Replace('\\','/');
                    string destPath = destDir;
                    if (!destPath.EndsWith(@"/")) destPath = destPath + '/';
                    // With preservePath the entry's stored folder is added under the destination,
                    // e.g. "out/" plus "docs/" gives "out/docs/".
                    if (preservePathValue) destPath += Path;
                    // A folder or file that resolves outside the destination directory, e.g. an
                    // entry path "../x/", throws InvalidFileName.
                    if (!IsInsideDirectory(destPath, destDir)) ReportException(ErrorCode.InvalidFileName);
                    if (!Directory.Exists(destPath))
                    {
                        try
                        {
                            Directory.CreateDirectory(destPath);
                        }
                        catch{ReportException(ErrorCode.FileCreationFailed);}

                    }
                    if ((fileAttributes & FileAttributes.Directory) == FileAttributes.Directory)
                        return null;
                    destPath += Name;
                    if (!IsInsideDirectory(destPath, destDir)) ReportException(ErrorCode.InvalidFileName);
                    bool test = false;
                    try{test = File.Exists(destPath);}
                    catch{ReportException(ErrorCode.InvalidFileName);}
                    // With Overwrite.Never an existing file throws; otherwise its attributes are
                    // reset to Normal first so that a read-only file can be replaced.
                    if (test && overwrite ==Overwrite.Never) 
                        ReportException(ErrorCode.FileExists);
                    if (test) File.SetAttributes(destPath, FileAttributes.Normal);
                    outputFileStream = PathUtil.OpenFile(destPath, FileMode.Create, FileAccess.Write, FileShare.None);
                    if (outputFileStream == null) ReportException(ErrorCode.FileCreationFailed);

                }
                outStream = (outputFileStream != null) ? outputFileStream : destStream;

                
                // The counting layer computes a CRC only for unencrypted or Standard-encrypted
                // items, which is why only those are checked after extraction.
                outStream = cStream = new UtilityStream(outStream, m_sourceEncryption == Encryption.None 
                    || m_sourceEncryption == Encryption.Standard, 0);
                //DeCompress it
                if (m_sourceCompressionMethod == Briderix.CalriTo.Zip.CompressionMethod.Deflate)
                    outStream = new InflatingStream(outStream, false);

                if (m_sourceEncryption == Encryption.Standard)
                    outStream = new ZipDecryptingStream(outStream, this.Password, PasswordCheck);
                else if (m_sourceEncryption != Encryption.None)
                    outStream = new AesDecryptingStream(outStream, m_sourceEncryption, this.Password);
                
                return outStream;                
            }
            catch (Exception ex)
            {
                // A file opened before the failure is closed before the exception is rethrown.
                if (outputFileStream != null)outputFileStream.Close();
                throw ex;
            }
        }
         
        /// <summary>
        /// Compares the resolved path with baseDir plus a trailing '/', ignoring case, e.g.
        /// "C:/out/../x" resolves to "C:/x" and fails for "C:/out", and "C:/outside" also fails
        /// because the root compared is "C:/out/".
        /// </summary>
        private static bool IsInsideDirectory(string path, string baseDir)
        {
            string full = System.IO.Path.GetFullPath(path).Replace('\\', '/');
            string root = baseDir.EndsWith("/") ? baseDir : baseDir + '/';
            return full.StartsWith(root, StringComparison.OrdinalIgnoreCase);
        }

        private void OnUnzipCompleted(object sender, object state, ZipException currException) {ParentArchive.OnUnzipCompleted(sender, state, currException);}
      
        /// <summary>
        /// Clamps the processed count to Size; during a single-item unzip the total is this item's
        /// size and a finished item's status becomes EndUnzip or EndZip, otherwise the total is the
        /// whole archive's size.
        /// </summary>
        internal void RaiseProgress(ProgressEventArgs pe)
        {
            if (pe.ProcessedItemBytes > this.Size) pe.ProcessedItemBytes = Size;
            if(this.isAsyncOperation)
            {
                
                pe.TotalBytes = this.Size;
                if (pe.ProcessedItemBytes == Size)
                {
                    pe.ProcessedTotalBytes = pe.ProcessedItemBytes;
                    if (pe.Status == Status.Unzipping) pe.Status = Status.EndUnzip;
                    else if (pe.Status == Status.Zipping) pe.Status = Status.EndZip;
                }
            }
            else pe.TotalBytes = ParentArchive.Size;
            
            this.ParentArchive.RaiseProgress(pe);
        }

        /// <summary>
        /// Reports a problem as a warning tagged with this item's index instead of throwing.
        /// </summary>
        private void CreateError(ErrorCode error){ParentArchive.RaiseWarning(ParentArchive.IndexOfItem(this), new ZipException(error));}

        #region asyncDelegates
        /// <summary>
        /// Matches CopyRawEntry so that extraction can run through the archive's ThreadSafe helper.
        /// </summary>
        private delegate void UnzipWorker(bool preservePath, Overwrite overwrite, 
            Stream destStream);
        /// <summary>
        /// Matches OnUnzipCompleted, the completion callback for BeginUnzip.
        /// </summary>
        private delegate void UnzipCompletedHandler(object ignored, object state,
            ZipException currException);
        #endregion
    }
}
