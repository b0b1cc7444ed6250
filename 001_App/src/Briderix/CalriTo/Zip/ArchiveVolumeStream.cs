using System;
using System.Collections.Generic;
using System.IO;
using App.Zip.Headers;

namespace Briderix.CalriTo.Zip
{
	/// <summary>
	/// The stream of an archive on one or more volumes.
	/// Opened on an archive, it reads the central directory (or the gzip header) and fills the
	/// archive with its items; a spanned set (name.z01, name.z02, ..., name) reads as one stream.
	/// Opened on a span configuration, it writes volumes: each is filled up to the free space of its
	/// drive, is then renamed to name.zNN, and the Disk event asks for the next one.
	/// </summary>
	internal class ArchiveVolumeStream : Stream
	{
		private Archive archive;
		private Stream inner;
		private string name;
		private bool writing;
		private bool closed;

		// Reading a spanned set: the volumes and where each begins in the joined stream.
		private List<Stream> volumes;
		private List<long> volumeStarts;
		private long position;

		// Writing volumes.
		private int currentVolume;
		private long volumeCapacity;

		public ArchiveVolumeStream(Stream source, string name, Archive archive)
		{
			this.inner = source;
			this.name = name;
			this.archive = archive;
			try
			{
				ReadDirectory();
			}
			catch (Exception ex)
			{
				Close();
				if (ex is ZipException) throw;
				throw new ZipException(ErrorCode.CentralDirectoryCorrupt, ex);
			}
		}

		public ArchiveVolumeStream(SpanConfiguration configuration, Archive archive, string destName)
		{
			this.archive = archive;
			this.name = Path.GetFullPath(destName);
			writing = true;
			OpenVolume();
		}

		internal Stream InnerStream
		{
			get { return inner; }
		}

		#region Reading

		private void ReadDirectory()
		{
			inner.Position = 0;
			if (inner.Length >= 2 && inner.ReadByte() == 0x1f && inner.ReadByte() == 0x8b)
			{
				ReadGzip();
				return;
			}

			ZipEntryHeader end = new ZipEntryHeader();
			end.HeaderType = HeaderType.CentralDirEndRecord;
			inner.Position = 0;
			if (!end.Load(inner)) throw new ZipException(ErrorCode.EndOfCentralDirectoryNotFound);
			archive.Comment = end.ArchiveComment;

			if (end.CDEndRecord.DiskNumber > 0) JoinVolumes(end.CDEndRecord.DiskNumber);

			Position = VolumeStart(end.CDEndRecord.CentralDirDisk) + end.CDEndRecord.CentralDirOffset;
			for (long i = 0; i < end.CDEndRecord.TotalEntries; i++)
			{
				ZipEntryHeader entry = new ZipEntryHeader();
				entry.HeaderType = HeaderType.CentralDirEntry;
				if (!entry.Load(this)) throw new ZipException(ErrorCode.CentralDirectoryCorrupt);
				if (entry.VolumeLabel.Length > 0)
				{
					archive.VolumeLabel = entry.VolumeLabel;
					continue;
				}
				// Items address their local header in the joined stream.
				entry.CurrCDEntry.HeaderOffset += VolumeStart(entry.CurrCDEntry.DiskNumber);
				if (entry.CurrCDEntry.HeaderOffset < 0 || entry.CurrCDEntry.HeaderOffset >= Length)
					throw new ZipException(ErrorCode.CentralDirectoryCorrupt);
				archive.archiveItems.Add(new ArchiveItem(entry, this, archive));
			}
		}

		private void ReadGzip()
		{
			GzipHeader header = new GzipHeader();
			if (!header.Load(this)) throw new ZipException(ErrorCode.CorruptData);
			archive.archiveFormat = Format.Gzip;
			ArchiveItem item = new ArchiveItem(header, this, archive);
			// Without a stored name the item is named after the file, less its extension.
			item.itemName = header.Name.Length > 0 ? header.Name : Path.GetFileNameWithoutExtension(name);
			archive.archiveItems.Add(item);
		}

		// The set name.z01 ... name.zNN followed by this last volume.
		private void JoinVolumes(int lastVolume)
		{
			if (!(inner is FileStream)) throw new ZipException(ErrorCode.NotSupported);
			string baseName = Path.Combine(Path.GetDirectoryName(name), Path.GetFileNameWithoutExtension(name));
			volumes = new List<Stream>();
			volumeStarts = new List<long>();
			long start = 0;
			for (int i = 1; i <= lastVolume; i++)
			{
				string volumeName = baseName + ".z" + i.ToString("00");
				if (!File.Exists(volumeName)) throw new ZipException(ErrorCode.FileNotFound);
				Stream volume = new FileStream(volumeName, FileMode.Open, FileAccess.Read, FileShare.Read);
				volumes.Add(volume);
				volumeStarts.Add(start);
				start += volume.Length;
			}
			volumes.Add(inner);
			volumeStarts.Add(start);
		}

		private long VolumeStart(int volume)
		{
			if (volumes == null || volume < 0) return 0;
			if (volume >= volumeStarts.Count) throw new ZipException(ErrorCode.CentralDirectoryCorrupt);
			return volumeStarts[volume];
		}

		public override int Read(byte[] buffer, int offset, int count)
		{
			if (volumes == null) return inner.Read(buffer, offset, count);
			int total = 0;
			while (count > 0)
			{
				int v = volumeStarts.Count - 1;
				while (v > 0 && volumeStarts[v] > position) v--;
				Stream volume = volumes[v];
				volume.Position = position - volumeStarts[v];
				int n = volume.Read(buffer, offset, count);
				if (n <= 0)
				{
					if (v == volumes.Count - 1) break;
					position = volumeStarts[v + 1];
					continue;
				}
				position += n;
				offset += n;
				count -= n;
				total += n;
			}
			return total;
		}

		#endregion

		#region Writing

		public int CurrentVolume
		{
			get { return currentVolume; }
		}

		public long CurrentOffset
		{
			get { return inner.Position; }
		}

		public long BytesLeftOnCurrentVolume
		{
			get { return volumeCapacity - inner.Length; }
		}

		private void OpenVolume()
		{
			inner = new FileStream(name, FileMode.Create, FileAccess.ReadWrite, FileShare.None);
			volumeCapacity = FreeSpace(name);
		}

		// The free space of the drive that holds path.
		private static long FreeSpace(string path)
		{
			DriveInfo best = null;
			foreach (DriveInfo drive in DriveInfo.GetDrives())
			{
				try
				{
					string root = drive.RootDirectory.FullName;
					if (path.StartsWith(root, StringComparison.OrdinalIgnoreCase) && drive.IsReady
						&& (best == null || root.Length > best.RootDirectory.FullName.Length)) best = drive;
				}
				catch (IOException)
				{
				}
			}
			return best != null ? best.AvailableFreeSpace : long.MaxValue;
		}

		/// <summary>
		/// Ends the current volume (renamed name.zNN) and starts the next one, raising the Disk event
		/// first.
		/// </summary>
		public void StartNextVolume()
		{
			inner.Close();
			string baseName = Path.Combine(Path.GetDirectoryName(name), Path.GetFileNameWithoutExtension(name));
			string volumeName = baseName + ".z" + (currentVolume + 1).ToString("00");
			if (File.Exists(volumeName)) File.Delete(volumeName);
			File.Move(name, volumeName);
			currentVolume++;
			archive.OnDiskRequest(this, new DiskEventArgs(currentVolume, name));
			OpenVolume();
		}

		public override void Write(byte[] buffer, int offset, int count)
		{
			while (count > 0)
			{
				long left = BytesLeftOnCurrentVolume;
				if (left <= 0)
				{
					StartNextVolume();
					continue;
				}
				int n = (int)Math.Min(left, count);
				inner.Write(buffer, offset, n);
				offset += n;
				count -= n;
			}
		}

		#endregion

		public override bool CanRead { get { return !closed && !writing; } }
		public override bool CanSeek { get { return !closed; } }
		public override bool CanWrite { get { return !closed && writing; } }

		public override long Length
		{
			get
			{
				if (volumes != null) return volumeStarts[volumeStarts.Count - 1] + inner.Length;
				return inner.Length;
			}
		}

		public override long Position
		{
			get { return (volumes != null) ? position : inner.Position; }
			set
			{
				if (volumes != null) position = value;
				else inner.Position = value;
			}
		}

		public override long Seek(long offset, SeekOrigin origin)
		{
			switch (origin)
			{
				case SeekOrigin.Current: Position += offset; break;
				case SeekOrigin.End: Position = Length + offset; break;
				default: Position = offset; break;
			}
			return Position;
		}

		public override void SetLength(long value)
		{
			inner.SetLength(value);
		}

		public override void Flush()
		{
			if (!closed) inner.Flush();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && !closed)
			{
				closed = true;
				if (volumes != null)
				{
					foreach (Stream volume in volumes) volume.Close();
				}
				else if (inner != null)
				{
					inner.Close();
				}
			}
			base.Dispose(disposing);
		}
	}
}
