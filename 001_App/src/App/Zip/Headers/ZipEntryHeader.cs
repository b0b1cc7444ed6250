using System;
using System.IO;

namespace App.Zip.Headers
{
	internal class ZipEntryHeader : EntryHeader
	{
		private const FileAttributes VolumeLabelAttributes = (FileAttributes)0x28;

		protected Briderix.CalriTo.Zip.HeaderType HeaderKind;
		protected string ItemCommentText;
		protected string ArchiveCommentText;
		protected int VolumeIndex;
		protected Briderix.CalriTo.Zip.Encryption EncryptionMode;

		protected Zip64EndRecord EndRecord;
		protected CentralDirectoryHeader CentralEntry;
		protected LocalFileHeader LocalHeader;
		protected AesParameters AesData;
		private string volumeLabel;


		public Briderix.CalriTo.Zip.HeaderType HeaderType
		{
			get { return HeaderKind; }
			set
			{
				HeaderKind = value;
				switch (HeaderKind)
				{
					case Briderix.CalriTo.Zip.HeaderType.CentralDirEndRecord:
						if (EndRecord == null)
						{
							EndRecord = new Zip64EndRecord();
						}
						break;

					case Briderix.CalriTo.Zip.HeaderType.CentralDirEntry:
						if (CentralEntry == null)
						{
							CentralEntry = new CentralDirectoryHeader();
						}
						break;

					case Briderix.CalriTo.Zip.HeaderType.Local:
						if (LocalHeader == null)
						{
							LocalHeader = new LocalFileHeader();
						}
						break;

					default:
						break;
				}
			}
		}

		internal int HeaderSize
		{
			get
			{
				int h = 0;

				switch (HeaderKind)
				{
					case Briderix.CalriTo.Zip.HeaderType.CentralDirEndRecord:
						if (ArchiveCommentText != null)
							h = ArchiveCommentText.Length;
						if (EndRecord.CentralDirOffset > 4294967295 || EndRecord.TotalEntries >= 65536 || forceZip64)
							h += 76;
						return ZipConstants.EndRecordFixedLength + h;

					case Briderix.CalriTo.Zip.HeaderType.CentralDirEntry:
						if (Name != null)
							h = Name.Length;
						if (Path != null)
							h += Path.Length;
						if (ItemCommentText != null)
							h += ItemCommentText.Length;
						if (EncryptionMode > Briderix.CalriTo.Zip.Encryption.Standard && EncryptionMode <= Briderix.CalriTo.Zip.Encryption.Triple)
							h += ZipConstants.AesExtraDataSize;
						if (needsUnicodeName)
							h += 12 + Name.Length * 2 + Path.Length * 2;
						int z = 0;
						if (CentralEntry.UncompressedSize > 4294967295)
							z += 8;
						if (CentralEntry.CompressedSize > 4294967295)
							z += 8;
						if (CentralEntry.HeaderOffset > 4294967295)
							z += 8;
						if (forceZip64)
							z = 24;
						if (z > 0)
							h += z + 4;

						return ZipConstants.CentralHeaderFixedLength + h;
					case Briderix.CalriTo.Zip.HeaderType.Local:
						if (Name != null)
							h = Name.Length;
						if (Path != null)
							h += Path.Length;
						if (EncryptionMode > Briderix.CalriTo.Zip.Encryption.Standard && EncryptionMode <= Briderix.CalriTo.Zip.Encryption.Triple)
							h += ZipConstants.AesExtraDataSize;
						if (needsUnicodeName)
							h += 10 + Name.Length * 2 + Path.Length * 2;
						if (Size > 4294967295 || CompressedSize > 4294967295 || forceZip64)
							h += 20;
						return h + ZipConstants.LocalHeaderFixedLength;

					default:
						return 0;
				}
			}
		}

		public string ItemComment
		{
			get { return ItemCommentText; }
			set { ItemCommentText = value; }
		}

		internal string ArchiveComment
		{
			get { return ArchiveCommentText; }
			set { ArchiveCommentText = value; }
		}

		public int VolumeNumber
		{
			get { return VolumeIndex; }
			set { VolumeIndex = value; }
		}

		internal Briderix.CalriTo.Zip.Encryption Encryption
		{
			get { return EncryptionMode; }
			set
			{
				EncryptionMode = value;
				if (AesData == null && EncryptionMode > Briderix.CalriTo.Zip.Encryption.Standard && EncryptionMode <= Briderix.CalriTo.Zip.Encryption.Triple)
				{
					AesData = new AesParameters();
				}
			}
		}

		internal Zip64EndRecord CDEndRecord
		{
			get { return EndRecord; }
			set { EndRecord = value; }
		}

		internal CentralDirectoryHeader CurrCDEntry
		{
			get { return CentralEntry; }
			set { CentralEntry = value; }
		}

		internal LocalFileHeader CurrLocalHeader
		{
			get { return LocalHeader; }
			set { LocalHeader = value; }
		}

		internal AesParameters AESInfo
		{
			get { return AesData; }
			set { AesData = value; }
		}

		internal string VolumeLabel
		{
			get { return volumeLabel; }
			set { volumeLabel = value; }
		}


		internal ZipEntryHeader()
		{
			LocalHeader = null;
			CentralEntry = null;
			EndRecord = null;
			ItemCommentText = "";
			ArchiveCommentText = "";
			crc = 0;
			VolumeIndex = -1;
			EncryptionMode = Briderix.CalriTo.Zip.Encryption.None;
			volumeLabel = "";
			AesData = null;
		}

		public override void Build(System.IO.Stream headerStream)
		{
			bool zip64FieldsUsed = false;

			switch (HeaderKind)
			{
				case Briderix.CalriTo.Zip.HeaderType.CentralDirEndRecord:
				{
					int hSize = HeaderSize;
					byte[] record = new byte[hSize];
					int i = 0;
					if (EndRecord.CentralDirOffset > 4294967295 || EndRecord.TotalEntries >= 65536 || forceZip64)
					{
						zip64FieldsUsed = true;

						// Write the Zip64 End Of Central Directory Record Signature.
						PathUtil.WriteUInt32(record, ref i, ZipConstants.Zip64EndOfCentralDirectorySignature);

						// Write the size of the Zip64 End Of Central Directory Record.
						PathUtil.WriteInt64(record, ref i, 44L);

						// Write Version made by and Version needed to extract.
						PathUtil.WriteUInt16(record, ref i, 10);
						PathUtil.WriteUInt16(record, ref i, ZipConstants.MinVersionNeeded);

						// Write Number of this disk.
						PathUtil.WriteUInt32(record, ref i, EndRecord.DiskNumber);

						// Write Number of the disk with the start of the central directory.
						PathUtil.WriteUInt32(record, ref i, EndRecord.CentralDirDisk);

						// Write Total number of entries in the central directory on this disk.
						PathUtil.WriteInt64(record, ref i, EndRecord.EntriesOnDisk);

						// Write Total number of entries in the central directory.
						PathUtil.WriteInt64(record, ref i, EndRecord.TotalEntries);

						// Write Size of the central directory.
						PathUtil.WriteInt64(record, ref i, EndRecord.CentralDirSize);

						// Write Offset of the start of the central directory.
						PathUtil.WriteInt64(record, ref i, EndRecord.CentralDirOffset);

						// Write the Zip64 End Of Central Directory Locator Signature.
						PathUtil.WriteUInt32(record, ref i, ZipConstants.Zip64EndLocatorSignature);

						// Write Number of the disk with the start of the Zip64 end record.
						PathUtil.WriteUInt32(record, ref i, EndRecord.CentralDirDisk);

						// Write Offset of the Zip64 End Of Central Directory Record, 8 bytes.
						PathUtil.WriteInt64(record, ref i, EndRecord.CentralDirOffset + EndRecord.CentralDirSize);

						// Write Total number of disks.
						PathUtil.WriteUInt32(record, ref i, EndRecord.DiskNumber);
					}

					// Write End Of Central Directory Record Signature.
					PathUtil.WriteUInt32(record, ref i, ZipConstants.EndOfCentralDirectorySignature);

					// Write Disk Number: This is the number of this disk.
					PathUtil.WriteUInt16(record, ref i, EndRecord.DiskNumber);

					// Write Central Dir Disk Num.
					PathUtil.WriteUInt16(record, ref i, EndRecord.CentralDirDisk);

					// Write Number of entries this disk.
					PathUtil.WriteUInt16(record, ref i, (int)EndRecord.EntriesOnDisk);

					// Write total number Central Dir entries.
					PathUtil.WriteUInt16(record, ref i, (int)EndRecord.TotalEntries);

					// Write Central dir size.
					PathUtil.WriteUInt32(record, ref i, EndRecord.CentralDirSize);

					// Write offset to start of Central Dir.
					if (zip64FieldsUsed)
						PathUtil.WriteUInt32(record, ref i, 0xffffffffL); // If Zip64 records are used write -1.
					else
						PathUtil.WriteUInt32(record, ref i, EndRecord.CentralDirOffset);

					int commentLen = ArchiveCommentText.Length;

					PathUtil.WriteUInt16(record, ref i, commentLen);

					if (commentLen > 0)
						PathUtil.WriteString(record, ref i, ArchiveCommentText, commentLen);
					headerStream.Write(record, 0, hSize);
					break;
				}

				case Briderix.CalriTo.Zip.HeaderType.CentralDirEntry:
				{
					bool encryptionActive;
					if (EncryptionMode > Briderix.CalriTo.Zip.Encryption.Standard && EncryptionMode <= Briderix.CalriTo.Zip.Encryption.Triple)
						encryptionActive = true;
					else
						encryptionActive = false;
					if (encryptionActive)
						AesData.AesStrength = (EncryptionMode == Briderix.CalriTo.Zip.Encryption.Aes128Bit) ? 1 : (EncryptionMode == Briderix.CalriTo.Zip.Encryption.Aes192Bit) ? 2 : 3;

					int hSize = HeaderSize;
					byte[] record = new byte[hSize];

					int programVersion = 10;
					int softwareVersion = ZipConstants.MinVersionNeeded;
					int j = 0;

					// Write the Central Dir entry signature.
					PathUtil.WriteUInt32(record, ref j, ZipConstants.CentralDirectoryHeaderSignature);

					// Write this program version.
					PathUtil.WriteUInt16(record, ref j, programVersion);

					// Write the software version needed.
					PathUtil.WriteUInt16(record, ref j, softwareVersion);

					// Write the general purpose bit flag.
					// if filesize is zero then there is no point in compressing it.
					int BitFlag = 4;
					if (CentralEntry.UncompressedSize == 0)  // this is an uncompressed file, don't give it the streaming flag.
						BitFlag = 0;
					if (EncryptionMode != Briderix.CalriTo.Zip.Encryption.None)
						BitFlag += 1;
					PathUtil.WriteUInt16(record, ref j, BitFlag);

					// Write the CompressedDataMethod
					int CompressionMethod = CentralEntry.CompressionMethod;
					if (CentralEntry.UncompressedSize == 0)
						CompressionMethod = ZipConstants.StoredMethod;  // No method
					if (encryptionActive)
					{
						AesData.ActualCompressionMethod = CompressionMethod;
						CompressionMethod = ZipConstants.AesMethodId;  // Set the method to 99 (AES) per WinZip Technical Note.
					}
					PathUtil.WriteUInt16(record, ref j, CompressionMethod);

					int iModifiedTime = 0;
					int iModifiedDate = 0;

					if (FileAttribute == VolumeLabelAttributes)
					{
						iModifiedTime = 0;
						iModifiedDate = 0;
					}
					else
					{
						PathUtil.ToDosDateTime(LastModified, ref iModifiedDate, ref iModifiedTime);
					}

					//Write date and time.
					PathUtil.WriteUInt16(record, ref j, iModifiedTime);
					PathUtil.WriteUInt16(record, ref j, iModifiedDate);
					long crc32 = CentralEntry.Crc32;
					if (encryptionActive)
						crc32 = 0;
					// Write Checksum.
					PathUtil.WriteUInt32(record, ref j, crc32);

					// Write Compressed Size.
					if (CentralEntry.CompressedSize > 4294967295 || forceZip64)
					{
						PathUtil.WriteUInt32(record, ref j, 0xffffffffL);
						zip64FieldsUsed = true;
					}
					else
						PathUtil.WriteUInt32(record, ref j, CentralEntry.CompressedSize);

					// Write Actual Size.
					if (CentralEntry.UncompressedSize > 4294967295 || forceZip64)
					{
						PathUtil.WriteUInt32(record, ref j, 0xffffffffL);
						zip64FieldsUsed = true;
					}
					else
						PathUtil.WriteUInt32(record, ref j, CentralEntry.UncompressedSize);

					// Write Name length.
					int filenameLength = Name.Length + Path.Length;
					PathUtil.WriteUInt16(record, ref j, filenameLength);

					// Write Extra Field Length.
					int ExtraFieldLength = 0;
					if (encryptionActive)
					{
						ExtraFieldLength = ZipConstants.AesExtraDataSize;
					}
					if (needsUnicodeName)
					{
						ExtraFieldLength += 12 + filenameLength * 2;

					}

					int zip64HeaderLength = 0;
					if (CentralEntry.HeaderOffset > 4294967295 || forceZip64)
						zip64HeaderLength += 8;
					if (CentralEntry.CompressedSize > 4294967295 || forceZip64)
						zip64HeaderLength += 8;
					if (CentralEntry.UncompressedSize > 4294967295 || forceZip64)
						zip64HeaderLength += 8;
					if (zip64HeaderLength != 0)
						ExtraFieldLength += zip64HeaderLength + 4;
					PathUtil.WriteUInt16(record, ref j, ExtraFieldLength);

					// Write Comment Length.
					PathUtil.WriteUInt16(record, ref j, ItemCommentText.Length);

					//Write the starting Disk Number : Disk Where the File Resides in a multi-part zip file
					PathUtil.WriteUInt16(record, ref j, CentralEntry.DiskNumber);

					// Write Internal File Attributes.
					PathUtil.WriteUInt16(record, ref j, 0x00);

					// Write External File Attributes.
					int externalAttributFiles = 0;
					int externalMSAttributFiles = 33024;

					if ((FileAttribute & FileAttributes.ReadOnly) == FileAttributes.ReadOnly)
					{
						externalAttributFiles += 0x1;

						externalMSAttributFiles = 33024 + 182;
					}
					else
						externalMSAttributFiles = 33024 + 36;

					if ((FileAttribute & FileAttributes.Hidden) == FileAttributes.Hidden)
						externalAttributFiles = externalAttributFiles + 0x2;

					if ((FileAttribute & FileAttributes.System) == FileAttributes.System)
						externalAttributFiles = externalAttributFiles + 0x4;

					if ((FileAttribute & FileAttributes.Archive) == FileAttributes.Archive)
						externalAttributFiles = externalAttributFiles + 0x20;

					if ((FileAttribute & FileAttributes.Directory) == FileAttributes.Directory)
					{
						externalAttributFiles = 0x10;
						externalMSAttributFiles = 0x00;  // reset it.
					}
					if (FileAttribute == VolumeLabelAttributes)
					{
						externalAttributFiles = 0x28;
						externalMSAttributFiles = 0x00;  // reset it.
					}
					PathUtil.WriteUInt16(record, ref j, externalAttributFiles);
					PathUtil.WriteUInt16(record, ref j, externalMSAttributFiles);

					// Write Local Header Relative Offset as 4 bytes.
					if (CentralEntry.HeaderOffset > 4294967295 || forceZip64)
					{
						PathUtil.WriteUInt32(record, ref j, 0xffffffffL);
						zip64FieldsUsed = true;
					}
					else
						PathUtil.WriteUInt32(record, ref j, CentralEntry.HeaderOffset);

					// Write File Name.

					PathUtil.WriteString(record, ref j, Path + name, filenameLength);

					if (encryptionActive)
					{
						WriteAESExtraDataField(record, ref j);
					}

					if (needsUnicodeName)
					{
						PathUtil.WriteUInt16(record, ref j, 0x554E);   // 2 bytes header id
						PathUtil.WriteUInt16(record, ref j, 8 + filenameLength * 2);  // 2 bytes data size following

						PathUtil.WriteUInt32(record, ref j, 0x5843554EL);  // 4 bytes signature

						PathUtil.WriteUInt32(record, ref j, filenameLength);  // Name unicode chars length
						PathUtil.WriteUnicodeString(record, ref j, Path + name, filenameLength);
					}
					if (zip64FieldsUsed)
					{
						PathUtil.WriteUInt16(record, ref j, 0x0001);
						PathUtil.WriteUInt16(record, ref j, zip64HeaderLength);
						if (CentralEntry.UncompressedSize > 4294967295 || forceZip64)
							PathUtil.WriteInt64(record, ref j, CentralEntry.UncompressedSize);
						if (CentralEntry.CompressedSize > 4294967295 || forceZip64)
							PathUtil.WriteInt64(record, ref j, CentralEntry.CompressedSize);
						if (CentralEntry.HeaderOffset > 4294967295 || forceZip64)
							PathUtil.WriteInt64(record, ref j, CentralEntry.HeaderOffset);
					}
					if (ItemComment != null && ItemComment.Length > 0)
						PathUtil.WriteString(record, ref j, ItemComment, ItemComment.Length);

					headerStream.Write(record, 0, hSize);// write the byte[] to the physical file.

					break;
				}
				case Briderix.CalriTo.Zip.HeaderType.Local:
				{
					bool encryptionActive2;
					if (EncryptionMode > Briderix.CalriTo.Zip.Encryption.Standard && EncryptionMode <= Briderix.CalriTo.Zip.Encryption.Triple)
						encryptionActive2 = true;
					else
						encryptionActive2 = false;
					if (encryptionActive2)
						AesData.AesStrength = (EncryptionMode == Briderix.CalriTo.Zip.Encryption.Aes128Bit) ? 1 : (EncryptionMode == Briderix.CalriTo.Zip.Encryption.Aes192Bit) ? 2 : 3;
					int hSize = HeaderSize;
					byte[] record = new byte[hSize];
					int programVersionNeeded = ZipConstants.MinVersionNeeded;
					int ptr = 0;

					PathUtil.WriteUInt32(record, ref ptr, ZipConstants.LocalFileHeaderSignature);
					PathUtil.WriteUInt16(record, ref ptr, programVersionNeeded);

					int BitFlag = 4;
					if (Size == 0)  // this is an uncompressed file, don't give it the streaming flag.
						BitFlag = 0;

					if (EncryptionMode != Briderix.CalriTo.Zip.Encryption.None)
						BitFlag += 1;
					PathUtil.WriteUInt16(record, ref ptr, BitFlag);

					int CompressionMethod = LocalHeader.CompressionMethod;
					if (Size == 0)
						CompressionMethod = ZipConstants.StoredMethod;

					if (encryptionActive2)
					{
						AesData.ActualCompressionMethod = CompressionMethod;
						CompressionMethod = ZipConstants.AesMethodId;  // Set the method to 99 (AES) per WinZip Technical Note.
					}
					PathUtil.WriteUInt16(record, ref ptr, CompressionMethod);

					int iModifiedTime = 0;
					int iModifiedDate = 0;

					PathUtil.ToDosDateTime(LastModified, ref iModifiedDate, ref iModifiedTime);

					//Write date and time.
					PathUtil.WriteUInt16(record, ref ptr, iModifiedTime);
					PathUtil.WriteUInt16(record, ref ptr, iModifiedDate);

					long crc32 = crc;
					if (encryptionActive2)
						crc32 = 0;
					PathUtil.WriteUInt32(record, ref ptr, crc32);

					if (CompressedSize > 4294967295 || forceZip64)
					{
						PathUtil.WriteUInt32(record, ref ptr, 0xffffffffL);
						zip64FieldsUsed = true;
					}
					else
						PathUtil.WriteUInt32(record, ref ptr, CompressedSize);// Write compressed size as 4 bytes.

					if (Size > 4294967295 || forceZip64)
					{
						PathUtil.WriteUInt32(record, ref ptr, 0xffffffffL);
						zip64FieldsUsed = true;
					}
					else
						PathUtil.WriteUInt32(record, ref ptr, Size); // Write actual size as 4 bytes.

					int filenameLength = Name.Length + Path.Length;

					PathUtil.WriteUInt16(record, ref ptr, filenameLength); // Write file name length as 2 bytes.

					// Write Extra Field Length.
					int ExtraFieldLength = 0;

					if (encryptionActive2)
					{
						ExtraFieldLength = ZipConstants.AesExtraDataSize;
					}
					if (needsUnicodeName)
					{
						ExtraFieldLength += 10 + Name.Length * 2 + Path.Length * 2;

					}
					if (zip64FieldsUsed)
					{
						ExtraFieldLength += 20;
					}
					PathUtil.WriteUInt16(record, ref ptr, ExtraFieldLength); // Write extra field length 2 bytes.

					PathUtil.WriteString(record, ref ptr, Path + name, filenameLength); // Write file name.

					if (encryptionActive2)
						WriteAESExtraDataField(record, ref ptr);

					if (needsUnicodeName)
					{
						PathUtil.WriteUInt16(record, ref ptr, 0x554E);   // 2 bytes header id

						PathUtil.WriteUInt16(record, ref ptr, 6 + filenameLength * 2);  // 2 bytes data size following

						PathUtil.WriteUInt32(record, ref ptr, 0x5843554EL);  // 4 bytes signature

						PathUtil.WriteUInt16(record, ref ptr, filenameLength);  // Name unicode chars length
						PathUtil.WriteUnicodeString(record, ref ptr, Path + name, filenameLength);
					}

					if (zip64FieldsUsed)
					{
						PathUtil.WriteUInt16(record, ref ptr, 0x0001);
						PathUtil.WriteUInt16(record, ref ptr, 16);
						PathUtil.WriteInt64(record, ref ptr, Size);
						PathUtil.WriteInt64(record, ref ptr, CompressedSize);
					}
					headerStream.Write(record, 0, hSize);
					break;
				}

				default:
					break;
			}
		}

		private void WriteAESExtraDataField(byte[] buffer, ref int position)
		{
			AesData.AesHeaderId = ZipConstants.AesExtraHeaderId;
			AesData.AesDataSize = ZipConstants.AesDataSize;
			AesData.VendorVersion = ZipConstants.SupportedVersionTwo;   // Vendor version AE-2.
			System.Array.Copy(ZipConstants.AesVendorId, 0, AesData.VendorId, 0, 2);  // "AE" vendor ID

			PathUtil.WriteUInt16(buffer, ref position, AesData.AesHeaderId);	// Heading ID
			PathUtil.WriteUInt16(buffer, ref position, AesData.AesDataSize);		//  "0x0007" the WinZip documentation specifies 7 bytes as data size here, even though there are 11 bytes for the AES extra data field.
			PathUtil.WriteUInt16(buffer, ref position, AesData.VendorVersion);		// Vendor Version [1, 2 ] --> [ "AE-1", "AE-2" ]
			System.Array.Copy(AesData.VendorId, 0, buffer, position, 2);		// "AE" Vendor ID
			position = position + 2;
			buffer[position++] = (byte)AesData.AesStrength; 	// Encryption Strength [1,2,3] --> [128, 192, 256]
			PathUtil.WriteUInt16(buffer, ref position, AesData.ActualCompressionMethod);		// Actual compression method
		}

		public override bool Load(Stream srcStream)
		{
			bool blWasReadSuccessful = false;

			switch (HeaderKind)
			{
				case Briderix.CalriTo.Zip.HeaderType.CentralDirEndRecord:
				{
					long len = srcStream.Length;//Current Stream length
					long rlen = 65536 + ZipConstants.EndRecordFixedLength;
					if (len < 65536)
					{
						srcStream.Position = 0;
						rlen = len;//Total bytes that will be read from current file being read.
					}
					else
					{
						srcStream.Position = len - 65536;
					}
					byte[] buffer = new byte[rlen];
					srcStream.Read(buffer, 0, (int)rlen);
					/* now to find where the Central Dir end record starts we need to find its signature.  */
					int ptr = FindSignatureOffset(buffer, (int)(rlen - (ZipConstants.EndRecordFixedLength - 4)), ZipConstants.EndOfCentralDirectorySignature);

					if (ptr != -1)
					{
						int offset = ptr;
						blWasReadSuccessful = true;

						// Skip Archive signature.
						ptr += 4;

						// Read Number of this disk.
						EndRecord.DiskNumber = PathUtil.ReadUInt16(buffer, ref ptr);


						// Read Number of the disk with the start of the central directory.
						EndRecord.CentralDirDisk = PathUtil.ReadUInt16(buffer, ref ptr);


						// Read Total number of entries in the central directory this disk.
						EndRecord.EntriesOnDisk = PathUtil.ReadUInt16(buffer, ref ptr);


						// Read Total number of entries in the central directory.
						EndRecord.TotalEntries = PathUtil.ReadUInt16(buffer, ref ptr);


						// Read Size of the central directory.
						EndRecord.CentralDirSize = PathUtil.ReadUInt32(buffer, ref ptr);


						// Read Offset from the start of the first disk number to the start of the Central Dir.
						EndRecord.CentralDirOffset = PathUtil.ReadUInt32(buffer, ref ptr);


						// Read ZipFile comment
						int iCommentLen = PathUtil.ReadUInt16(buffer, ref ptr);
						if (iCommentLen > 0)
							ArchiveCommentText = PathUtil.ReadString(buffer, ref ptr, iCommentLen);

						// This is a zip64 archive we need to figure out it's [Central Dir] record
						if (EndRecord.CentralDirOffset == 0xffffffff)
						{
							// Read Locator signature.
							ptr = offset - ZipConstants.Zip64LocatorLength;
							int TestCentralDirSig64Pos = PathUtil.ReadInt32Unchecked(buffer, ref ptr);
							if (TestCentralDirSig64Pos != ZipConstants.Zip64EndLocatorSignature)
								throw new System.Exception("Proper Zip64 Central Directory Locator signature not found where it was expected.");

							// Read the number of the disk with the start of the Zip64 end record.
							int iZip64EndofCentralDirectoryLocatorNumberOfDisk = PathUtil.ReadInt32Unchecked(buffer, ref ptr);

							// Read Relative offset of the zip64 end-of-central-directory record:
							long Zip64EndOfCentralDirectoryRecordRelativeOffset = PathUtil.ReadInt64(buffer, ref ptr);

							// Read the total number of disks.
							int TotalZipDisks = PathUtil.ReadInt32Unchecked(buffer, ref ptr);

							// set the file pointer to the Zip64 End Of Central Directory Record
							srcStream.Position = Zip64EndOfCentralDirectoryRecordRelativeOffset;

							// Read the signature and the size of the Zip64 End Of Central Directory Record.
							ptr = 0;
							int buffsize = 12;
							srcStream.Read(buffer, ptr, buffsize);


							// Read Archive signature.
							TestCentralDirSig64Pos = PathUtil.ReadInt32Unchecked(buffer, ref ptr);
							if (TestCentralDirSig64Pos != ZipConstants.Zip64EndOfCentralDirectorySignature)
								throw new System.Exception("Proper Zip64 Central Directory End signature not found where it was expected.");

							// Read the size of the remaining record.
							Zip64EndOfCentralDirectoryRecordRelativeOffset = PathUtil.ReadInt64(buffer, ref ptr);
							if (Zip64EndOfCentralDirectoryRecordRelativeOffset < 44 || Zip64EndOfCentralDirectoryRecordRelativeOffset > srcStream.Length - srcStream.Position)
								throw new System.Exception("Zip64 Central Directory End record size is not valid.");

							// now change the buffer to accomodate it's new size.
							buffer = new byte[Zip64EndOfCentralDirectoryRecordRelativeOffset];
							srcStream.Read(buffer, 0, (int)Zip64EndOfCentralDirectoryRecordRelativeOffset);


							// Read Version made by.
							ptr = 0;
							int us = PathUtil.ReadUInt16(buffer, ref ptr);

							// Read Version needed to extract.
							us = PathUtil.ReadUInt16(buffer, ref ptr);

							// Read Number of this disk.
							EndRecord.DiskNumber = PathUtil.ReadInt32Unchecked(buffer, ref ptr);

							// Read Number of the disk with the start of the central directory.
							EndRecord.CentralDirDisk = PathUtil.ReadInt32Unchecked(buffer, ref ptr);

							// Read Total entries for this disk.
							EndRecord.EntriesOnDisk = PathUtil.ReadInt64(buffer, ref ptr);

							// Read Total entries for central directory..
							EndRecord.TotalEntries = PathUtil.ReadInt64(buffer, ref ptr);

							// Read the size of the Central Directory.
							EndRecord.CentralDirSize = PathUtil.ReadInt64(buffer, ref ptr);

							// Read Offset of the start of the Central Directory.
							EndRecord.CentralDirOffset = PathUtil.ReadInt64(buffer, ref ptr);
						}
					}
					break;
				}

				case Briderix.CalriTo.Zip.HeaderType.CentralDirEntry:
				{
					// First buffer of the CEntry until the end of the Central Dir filename etc comes into play.
					byte[] buffer = new byte[ZipConstants.CentralHeaderFixedLength];
					srcStream.Read(buffer, 0, ZipConstants.CentralHeaderFixedLength);
					int ptr = 0;

					// Read the CentralDir Signature.
					if (PathUtil.ReadInt32Unchecked(buffer, ref ptr) == ZipConstants.CentralDirectoryHeaderSignature)
					{
						// fill the CEntry buffer entry here.
						blWasReadSuccessful = true;
						CentralEntry.VersionMadeBy = PathUtil.ReadUInt16(buffer, ref ptr);
						CentralEntry.VersionNeeded = PathUtil.ReadUInt16(buffer, ref ptr);
						CentralEntry.Flags = PathUtil.ReadUInt16(buffer, ref ptr);
						CentralEntry.CompressionMethod = PathUtil.ReadUInt16(buffer, ref ptr);
						CentralEntry.LastModTime = PathUtil.ReadUInt16(buffer, ref ptr);
						CentralEntry.LastModDate = PathUtil.ReadUInt16(buffer, ref ptr);
						CentralEntry.Crc32 = PathUtil.ReadUInt32(buffer, ref ptr);
						CentralEntry.CompressedSize = PathUtil.ReadUInt32(buffer, ref ptr);
						CentralEntry.UncompressedSize = PathUtil.ReadUInt32(buffer, ref ptr);
						CentralEntry.FileNameLength = PathUtil.ReadUInt16(buffer, ref ptr);
						CentralEntry.ExtraFieldLength = PathUtil.ReadUInt16(buffer, ref ptr);
						CentralEntry.CommentLength = PathUtil.ReadUInt16(buffer, ref ptr);
						CentralEntry.DiskNumber = PathUtil.ReadUInt16(buffer, ref ptr);
						CentralEntry.InternalAttributes = PathUtil.ReadUInt16(buffer, ref ptr);
						CentralEntry.ExternalAttributes = PathUtil.ReadInt32Unchecked(buffer, ref ptr);

						int extAttributes = CentralEntry.ExternalAttributes;

						FileAttribute = 0;

						if ((extAttributes & 0x1) != 0)
							FileAttribute = FileAttribute | FileAttributes.ReadOnly;
						if ((extAttributes & 2) != 0)
							FileAttribute = FileAttribute | FileAttributes.Hidden;
						if ((extAttributes & 0x20) != 0)
							FileAttribute = FileAttribute | FileAttributes.Archive;
						if ((extAttributes & 4) != 0)
							FileAttribute = FileAttribute | FileAttributes.System;

						// Read lHeaderRelativeOffset.
						CentralEntry.HeaderOffset = PathUtil.ReadUInt32(buffer, ref ptr);

						// Read the Variable data.
						// This will buffer the Filename, Extra Field, and File Comment.
						//
						int buffsize = CentralEntry.FileNameLength + CentralEntry.ExtraFieldLength + CentralEntry.CommentLength;
						buffer = new byte[buffsize];
						srcStream.Read(buffer, 0, buffsize);
						ptr = 0;

						// Read [Filename] buffer.
						CentralEntry.FileName = PathUtil.ReadString(buffer, ref ptr, CentralEntry.FileNameLength);
						// Read [Extra Field] buffer.
						CentralEntry.ExtraField = new byte[CentralEntry.ExtraFieldLength];
						System.Array.Copy(buffer, ptr, CentralEntry.ExtraField, 0, CentralEntry.ExtraFieldLength);
						ptr = ptr + CentralEntry.ExtraFieldLength;
						// Read [Comment Buffer] buffer.
						CentralEntry.Comment = PathUtil.ReadString(buffer, ref ptr, CentralEntry.CommentLength);

						if ((extAttributes & 0x28) != 0 & CentralEntry.LastModTime == 0 & CentralEntry.LastModDate == 0)
						{
							volumeLabel = CentralEntry.FileName; // volume labels dont follow the Zip FileName style for directories so don't preappend.
						}
						else
						{
							PathUtil.SplitPath(CentralEntry.FileName, ref name, ref path);// Assign [name = PureFilename] , [path = Path]

							// Check for encryption and for the headers in [Extra Data Fields]
							if ((CentralEntry.Flags & 1) > 0)
							{
								EncryptionMode = Briderix.CalriTo.Zip.Encryption.Standard;
							}

							int iTotalDataSize = 0;
							for (int ll = 0; ll < CentralEntry.ExtraFieldLength; ll += iTotalDataSize)
							{
								// Read the header.
								int iHeader = PathUtil.ReadUInt16(CentralEntry.ExtraField, ref ll);
								iTotalDataSize = PathUtil.ReadUInt16(CentralEntry.ExtraField, ref ll);
								if (ll + iTotalDataSize > CentralEntry.ExtraFieldLength)
									break;

								//
								// buffer [Extra Info Field header]
								byte[] ExtraInfo = new byte[iTotalDataSize];
								System.Array.Copy(CentralEntry.ExtraField, ll, ExtraInfo, 0, iTotalDataSize);
								int InnerPtr = 0;

								switch (iHeader)
								{
									case 0x554E:
										// Unicode filename header.
										InnerPtr = InnerPtr + 4;
										int size = PathUtil.ReadInt32Unchecked(ExtraInfo, ref InnerPtr);
										CentralEntry.FileName = PathUtil.ReadUnicodeString(ExtraInfo, ref InnerPtr, size);
										PathUtil.SplitPath(CentralEntry.FileName, ref name, ref path);
										break;
									case ZipConstants.AesExtraHeaderId: // Get the AES data if present.
										if (AesData == null)
											AesData = new AesParameters();
										ReadAESExtraDataField(ExtraInfo, ExtraInfo.Length);

										EncryptionMode = (AesData.AesStrength == 0x01) ? Briderix.CalriTo.Zip.Encryption.Aes128Bit : (AesData.AesStrength == 0x02) ? Briderix.CalriTo.Zip.Encryption.Aes192Bit : Briderix.CalriTo.Zip.Encryption.Triple;

										break;
									case 0x0001: // Zip64
										// Only fields too large will be present in the order of
										// 1. Original Size, 2. Compressed Size, 3. Local File Header Relative offset.

										if (CentralEntry.UncompressedSize == 0xffffffff)
										{
											if (iTotalDataSize == 0)
											{
												ExtraInfo = new byte[8];
												srcStream.Read(ExtraInfo, 0, 8);
											}
											CentralEntry.UncompressedSize = PathUtil.ReadInt64(ExtraInfo, ref InnerPtr);
										}
										if (CentralEntry.CompressedSize == 0xffffffff)
										{
											if (iTotalDataSize == 8)
											{
												ExtraInfo = new byte[8];
												srcStream.Read(ExtraInfo, 0, 8);
												InnerPtr = 0;
											}
											CentralEntry.CompressedSize = PathUtil.ReadInt64(ExtraInfo, ref InnerPtr);
										}
										if (CentralEntry.HeaderOffset == 0xffffffff)
										{
											CentralEntry.HeaderOffset = PathUtil.ReadInt64(ExtraInfo, ref InnerPtr);
										}
										if (CentralEntry.DiskNumber == 0xffff)
										{
											CentralEntry.DiskNumber = PathUtil.ReadInt32Unchecked(ExtraInfo, ref InnerPtr);
										}
										break;
									default:
										break;
								}
							}

							// Get the Actual size
							Size = CentralEntry.UncompressedSize;
							// Get the Actual Compression size.
							CompressedSize = CentralEntry.CompressedSize;

							// Get the Crc32.
							crc = CentralEntry.Crc32;
							// Get The Disk#
							VolumeIndex = CentralEntry.DiskNumber;

							// Get Last Modified Date and Time.
							LastModified = PathUtil.FromDosDateTime(CentralEntry.LastModDate, CentralEntry.LastModTime);

							if (Name.Length == 0 & Size == 0 && crc == 0)
							{
								FileAttribute = FileAttribute | FileAttributes.Directory;
							}
						}
					}

					break;
				}

				case Briderix.CalriTo.Zip.HeaderType.Local:
				{
					int ptr = 0;
					byte[] b = null;
					int HeaderSize = ZipConstants.LocalHeaderFixedLength;//HeaderSize is now the BufferSize
					byte[] buffer = null;
					buffer = new byte[HeaderSize];
					int r1 = srcStream.Read(buffer, 0, HeaderSize);
					if (r1 != HeaderSize)
					{
						return false;
					}
					if (PathUtil.ReadInt32Unchecked(buffer, ref ptr) == ZipConstants.LocalFileHeaderSignature)
					{
						blWasReadSuccessful = true;

						// Start reading the description and assigning it to the local header file.
						LocalHeader.VersionNeeded = PathUtil.ReadUInt16(buffer, ref ptr);
						LocalHeader.Flags = PathUtil.ReadUInt16(buffer, ref ptr);
						LocalHeader.CompressionMethod = PathUtil.ReadUInt16(buffer, ref ptr);
						LocalHeader.LastModTime = PathUtil.ReadUInt16(buffer, ref ptr);
						LocalHeader.LastModDate = PathUtil.ReadUInt16(buffer, ref ptr);
						LocalHeader.Crc32 = PathUtil.ReadUInt32(buffer, ref ptr);
						LocalHeader.CompressedSize = PathUtil.ReadUInt32(buffer, ref ptr);
						LocalHeader.UncompressedSize = PathUtil.ReadUInt32(buffer, ref ptr);
						LocalHeader.FileNameLength = PathUtil.ReadUInt16(buffer, ref ptr);
						LocalHeader.ExtraFieldLength = PathUtil.ReadUInt16(buffer, ref ptr);

						//
						// read the remainder of the local header.
						//
						int VariableLength = LocalHeader.FileNameLength + LocalHeader.ExtraFieldLength;
						b = null;
						b = new byte[VariableLength];
						r1 = srcStream.Read(b, 0, VariableLength);
						if (r1 != VariableLength)
						{
							return false;
						}
						//
						ptr = 0;

						//
						// Assign filename and extra field.
						//

						LocalHeader.FileName = PathUtil.ReadString(b, ref ptr, LocalHeader.FileNameLength);
						LocalHeader.ExtraField = new byte[LocalHeader.ExtraFieldLength];
						Array.Copy(b, ptr, LocalHeader.ExtraField, 0, LocalHeader.ExtraFieldLength);
						ptr = ptr + LocalHeader.ExtraFieldLength;

						PathUtil.SplitPath(LocalHeader.FileName, ref name, ref path);// Assign [name = PureFilename    ,   path=Path]

						int OffsetPtr = 0;
						while (OffsetPtr < LocalHeader.ExtraFieldLength)
						{
							// Read a Value and data block length.
							int Header = PathUtil.ReadUInt16(LocalHeader.ExtraField, ref OffsetPtr);
							int HeaderLength = PathUtil.ReadUInt16(LocalHeader.ExtraField, ref OffsetPtr);
							if (OffsetPtr + HeaderLength > LocalHeader.ExtraFieldLength)
								break;
							// buffer [Extra Info Field header]
							byte[] ExtraInfo = new byte[HeaderLength];
							Array.Copy(LocalHeader.ExtraField, OffsetPtr, ExtraInfo, 0, HeaderLength);
							int InnerPtr = 0;

							switch (Header)
							{
								case 0x554E:
									// Unicode filename header.
									InnerPtr = InnerPtr + 4;
									int size = PathUtil.ReadUInt16(ExtraInfo, ref InnerPtr);
									LocalHeader.FileName = PathUtil.ReadUnicodeString(ExtraInfo, ref InnerPtr, size);
									PathUtil.SplitPath(LocalHeader.FileName, ref name, ref path);
									break;

								case 1:
									// Zip64 sizes.
									if (LocalHeader.UncompressedSize == 0xffffffff)
										LocalHeader.UncompressedSize = PathUtil.ReadInt64(ExtraInfo, ref InnerPtr);
									if (LocalHeader.CompressedSize == 0xffffffff || LocalHeader.CompressedSize == 0x7fffffff)
									{
										try
										{
											LocalHeader.CompressedSize = PathUtil.ReadInt64(ExtraInfo, ref InnerPtr);
										}
										catch
										{
										}
									}
									break;

								case ZipConstants.AesExtraHeaderId: // Get the AES data if present.
									if (AesData == null)
										AesData = new AesParameters();
									ReadAESExtraDataField(ExtraInfo, ExtraInfo.Length);
									break;

								default:
									break;
							}
							OffsetPtr = OffsetPtr + HeaderLength;
						}

						Size = LocalHeader.UncompressedSize; // Actual size is assigned here.
						CompressedSize = LocalHeader.CompressedSize; // Compressed size assigned here.
						crc = LocalHeader.Crc32; // 4 bytes Crc32 verification checksum.

						LastModified = PathUtil.FromDosDateTime(LocalHeader.LastModDate, LocalHeader.LastModTime); // this takes the Datetime shorts and returns the date/time of the last modification in Datetime format.

						if ((Name.Length == 0) & (Size == 0) & (crc == 0))
						{
							FileAttribute = FileAttribute | FileAttributes.Directory;
						}
					}
					break;
				}
				default:
					break;
			}
			return blWasReadSuccessful;
		}

		private void ReadAESExtraDataField(byte[] data, int length)
		{
			// WinZip AES Extra Data Field
			int ptr = 0;
			AesData.AesHeaderId = ZipConstants.AesExtraHeaderId;
			AesData.AesDataSize = length;  // Byte count for the next portion of the extra field  7 bytes.
			if (AesData.AesDataSize != ZipConstants.AesDataSize)
			{
				throw new Briderix.CalriTo.Zip.ZipException(Briderix.CalriTo.Zip.ErrorCode.InvalidWzAESEncryptionFormat);
			}
			AesData.VendorVersion = PathUtil.ReadUInt16(data, ref ptr);
			if (AesData.VendorVersion != ZipConstants.SupportedVersionOne && AesData.VendorVersion != ZipConstants.SupportedVersionTwo)
			{
				throw new Briderix.CalriTo.Zip.ZipException(Briderix.CalriTo.Zip.ErrorCode.InvalidWzAESEncryptionFormat);
			}
			System.Array.Copy(data, ptr, AesData.VendorId, 0, 2);  // the "AE" Vendor ID.
			ptr = ptr + 2;
			if (AesData.VendorId[0] != ZipConstants.AesVendorId[0] || AesData.VendorId[1] != ZipConstants.AesVendorId[1])
				throw new Briderix.CalriTo.Zip.ZipException(Briderix.CalriTo.Zip.ErrorCode.InvalidWzAESEncryptionFormat);

			AesData.AesStrength = data[ptr++];
			if (AesData.AesStrength < 0x01 || AesData.AesStrength > 0x03)
				throw new Briderix.CalriTo.Zip.ZipException(Briderix.CalriTo.Zip.ErrorCode.InvalidWzAESEncryptionFormat);

			AesData.ActualCompressionMethod = PathUtil.ReadUInt16(data, ref ptr);  // Return the Compression ID
		}

		internal void WriteHeaderFields(Stream stream, int diskNumber, int entryCount, int startDisk, long centralDirOffset)
		{
			// Write the remainder of the End Of Central dir information.
			byte[] b = new byte[4];
			int ptr = 0;
			stream.Position = stream.Position + 4;
			PathUtil.WriteUInt16(b, ref ptr, diskNumber);	//  DiskNumber
			stream.Write(b, 0, 2);
			ptr = 0;
			PathUtil.WriteUInt16(b, ref ptr, startDisk);	//  CentralDirectoryDiskNumberStart
			stream.Write(b, 0, 2);
			ptr = 0;
			PathUtil.WriteUInt16(b, ref ptr, entryCount);	//  NumberOfEntriesThisDisk
			stream.Write(b, 0, 2);
			ptr = 0;
			stream.Position = stream.Position + 6;
			PathUtil.WriteUInt32(b, ref ptr, centralDirOffset);	//  StartOffsetOfTheCentDir32
			stream.Write(b, 0, 4);
		}

		// This reads the central dir end at the end of the zip file and sees if there are any vol's after it.
		internal bool HasSplitMarker(Stream stream)
		{
			bool isVol = false;
			long savedPos = stream.Position;
			if (EndRecord == null)
			{
				HeaderType = Briderix.CalriTo.Zip.HeaderType.CentralDirEndRecord;
				Load(stream);
			}

			int CCount = EndRecord.DiskNumber;
			if (CCount > 0)
				return true;

			byte[] fourBytes = new byte[4];
			stream.Position = EndRecord.CentralDirOffset + 42;
			stream.Read(fourBytes, 0, 4);
			int p = 0;
			stream.Position = PathUtil.ReadUInt32(fourBytes, ref p);
			if (stream.Position >= 4)
			{
				stream.Position = stream.Position - 4;
				stream.Read(fourBytes, 0, 4);
				p = 0;
				int sig = PathUtil.ReadInt32Unchecked(fourBytes, ref p);
				if ((sig == ZipConstants.SplitDataDescriptorSignature) || (sig == ZipConstants.SpanMarkerSignature))
					isVol = true;
			}
			stream.Position = savedPos;
			return isVol;
		}

		// This will find a signature in a buffer, searching backwards from the given index.
		internal int FindSignatureOffset(byte[] buffer, int startIndex, int signature)
		{
			int ptr = -1;
			for (int i = startIndex; i >= 0; i--)
			{
				ptr = i;
				if (PathUtil.ReadInt32Unchecked(buffer, ref ptr) == signature)
				{
					ptr = i;
					return ptr;
				}
			}
			return -1;
		}
	}
}
