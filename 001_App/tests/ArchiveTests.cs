/*
 * Drives Archive end to end against temporary folders. Zips it writes are checked with the
 * framework's ZipArchive, and it unzips zips made by the framework, by another zip tool, and ones
 * kept from earlier runs of this library. The tests cover zipping and unzipping to files and
 * streams, path and overwrite rules, item list editing, encryption with right and wrong passwords,
 * asynchronous Begin calls, corrupt and truncated input, gzip, argument errors, and feeding an
 * archive through Write in chunks. Non-fatal item errors are collected through the Exception event
 * as ZipException codes. A separate class checks that Archive is refused outside a design-time
 * licence context.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.IO;
using System.Linq;
using System.Threading;
using Briderix.CalriTo.Zip;
using Xunit;
using NetZip = System.IO.Compression;

// The licence context is global state: the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace App.Tests
{
	public class ArchiveTests : IDisposable
	{
		/// <summary>
		/// xUnit builds a new instance per test, so each test gets its own empty folder, and
		/// Dispose removes it afterwards.
		/// </summary>
		private readonly string dir = Path.Combine(Path.GetTempPath(), "apptests_" + Guid.NewGuid().ToString("N"));
		/// <summary>
		/// 50 copies of a 12-byte line, 600 bytes in all, so it compresses well.
		/// </summary>
		private readonly byte[] text = System.Text.Encoding.ASCII.GetBytes(string.Concat(Enumerable.Repeat("hello world\n", 50)));
		/// <summary>
		/// 3000 bytes of values 0 to 250 with little repetition, used to check that binary data
		/// survives intact.
		/// </summary>
		private readonly byte[] binary = Enumerable.Range(0, 3000).Select(i => (byte)(i * 7 % 251)).ToArray();

		public ArchiveTests()
		{
			// Archive's constructor is refused under a run-time licence context (see
			// LicenceTests), so every test switches to the design-time one first.
			LicenseManager.CurrentContext = new DesigntimeLicenseContext();
			Directory.CreateDirectory(dir);
		}

		public void Dispose()
		{
			// A cleanup failure is swallowed so that it cannot fail a test that has passed.
			try { Directory.Delete(dir, true); } catch (IOException) { }
		}

		private static readonly string MadeByZip = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "made-by-zip.zip");
		// src/a.txt and src/sub/b.bin zipped once by this library with each encryption and "s3cret".
		private static string S3cret(Encryption encryption) => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", encryption.ToString().ToLower() + "-s3cret.zip");

		/// <summary>
		/// Builds a path under this test's folder, e.g. P("src", "a.txt").
		/// </summary>
		private string P(params string[] parts) => Path.Combine(new[] { dir }.Concat(parts).ToArray());

		// A folder "src" holding a.txt and sub/b.bin.
		private string MakeSource()
		{
			Directory.CreateDirectory(P("src", "sub"));
			File.WriteAllBytes(P("src", "a.txt"), text);
			File.WriteAllBytes(P("src", "sub", "b.bin"), binary);
			return P("src");
		}

		/// <summary>
		/// Entries of length 0 are skipped, so folder entries do not appear among the keys; keys
		/// are full entry names with forward slashes.
		/// </summary>
		private static Dictionary<string, byte[]> ReadWithFramework(Stream zip)
		{
			// leaveOpen true keeps the caller's stream open for its own using block.
			using (var archive = new NetZip.ZipArchive(zip, NetZip.ZipArchiveMode.Read, true))
				return archive.Entries.Where(e => e.Length > 0).ToDictionary(e => e.FullName, e =>
				{
					var copy = new MemoryStream();
					using (var s = e.Open()) s.CopyTo(copy);
					return copy.ToArray();
				});
		}

		[Fact]
		public void QuickZip_folder_gives_a_zip_that_another_reader_unpacks()
		{
			var archive = new Archive { IncludeSubs = true };
			archive.QuickZip(MakeSource(), P("out.zip"));

			using (var zip = File.OpenRead(P("out.zip")))
			{
				var entries = ReadWithFramework(zip);
				// Zipping a folder stores its own name as the entries' prefix.
				Assert.Equal(text, entries["src/a.txt"]);
				Assert.Equal(binary, entries["src/sub/b.bin"]);
			}
		}

		[Fact]
		public void QuickZip_file_to_stream()
		{
			MakeSource();
			var output = new MemoryStream();
			// A single file is stored under its bare name, with no folder prefix.
			new Archive().QuickZip(P("src", "sub", "b.bin"), output);

			output.Position = 0;
			Assert.Equal(binary, ReadWithFramework(output)["b.bin"]);
		}

		[Fact]
		public void QuickUnzip_of_an_archive_made_by_zip_gives_the_same_bytes()
		{
			var archive = new Archive { PreservePath = true, Overwrite = Overwrite.Always };
			archive.QuickUnzip(MadeByZip, P("out"));

			// The checked-in zip holds its files under a "made" folder, which PreservePath
			// recreates.
			Assert.Equal(text, File.ReadAllBytes(P("out", "made", "a.txt")));
			Assert.Equal(binary, File.ReadAllBytes(P("out", "made", "sub", "b.bin")));
		}

		[Fact]
		public void QuickUnzip_of_a_stream_made_by_the_framework()
		{
			// Without includeBaseDirectory the entries are "a.txt" and "sub/b.bin", so the sub
			// folder is recreated under "out".
			NetZip.ZipFile.CreateFromDirectory(MakeSource(), P("fw.zip"));
			using (var source = File.OpenRead(P("fw.zip")))
				new Archive { PreservePath = true }.QuickUnzip(source, P("out"));

			Assert.Equal(binary, File.ReadAllBytes(P("out", "sub", "b.bin")));
		}

		[Fact]
		public void Unzip_follows_PreservePath_and_Overwrite()
		{
			var archive = new Archive { IncludeSubs = true, PreservePath = false };
			archive.QuickZip(MakeSource(), P("out.zip"));
			var warnings = new List<ErrorCode>();
			archive.Exception += (s, e) => warnings.Add(((ZipException)e.Exception).ErrorCode);

			// Without paths every file lands in the folder itself.
			archive.QuickUnzip(P("out.zip"), P("flat"));
			Assert.Equal(binary, File.ReadAllBytes(P("flat", "b.bin")));

			// A local file is put in place so the next unzip meets an existing a.txt without
			// Overwrite.Always.
			File.WriteAllText(P("flat", "a.txt"), "mine");
			archive.QuickUnzip(P("out.zip"), P("flat"));
			Assert.Equal("mine", File.ReadAllText(P("flat", "a.txt")));
			Assert.Contains(ErrorCode.FileExists, warnings);

			archive.Overwrite = Overwrite.Always;
			archive.QuickUnzip(P("out.zip"), P("flat"));
			Assert.Equal(text, File.ReadAllBytes(P("flat", "a.txt")));

			// An item's own Unzip takes its preservePath argument, not the archive's PreservePath.
			archive.Open(MadeByZip);
			archive.Items.Cast<ArchiveItem>().First(i => i.Name == "b.bin").Unzip(P("tree"), true, Overwrite.Never);
			Assert.Equal(binary, File.ReadAllBytes(P("tree", "made", "sub", "b.bin")));
			archive.Clear();
		}

		[Fact]
		public void Open_lists_items_and_Add_Insert_RemoveAt_then_Zip_and_Unzip()
		{
			NetZip.ZipFile.CreateFromDirectory(MakeSource(), P("in.zip"));
			File.WriteAllText(P("new.txt"), "added");
			File.WriteAllText(P("first.txt"), "inserted");

			var archive = new Archive();
			archive.Open(P("in.zip"));
			// Keys join Path and Name, so a nested item's Path ends with "/", as in "sub/b.bin".
			var listed = archive.Items.Cast<ArchiveItem>().ToDictionary(i => i.Path + i.Name);
			Assert.Equal(3000, listed["sub/b.bin"].Size);
			Assert.True(listed["sub/b.bin"].CompressedSize < 3000);
			// Zip times are stored with two-second resolution, hence the tolerance.
			Assert.Equal(File.GetLastWriteTime(P("src", "a.txt")), listed["a.txt"].LastModified, TimeSpan.FromSeconds(2));

			archive.Add(P("new.txt"));
			archive.Insert(0, P("first.txt"));
			archive.RemoveAt(archive.Items.Cast<ArchiveItem>().ToList().FindIndex(i => i.Name == "a.txt"));
			archive.Zip(P("out.zip"));

			archive.Open(P("out.zip"));
			// Insert at 0 puts first.txt ahead, RemoveAt drops a.txt, and Add appends new.txt.
			Assert.Equal(new[] { "first.txt", "b.bin", "new.txt" }, archive.Items.Cast<ArchiveItem>().Select(i => i.Name));
			archive.Unzip(P("out"));
			Assert.Equal("inserted", File.ReadAllText(P("out", "first.txt")));
			Assert.Equal(binary, File.ReadAllBytes(P("out", "b.bin")));
			Assert.False(File.Exists(P("out", "a.txt")));
			archive.Clear();
		}

		[Theory]
		[InlineData(Encryption.Standard)]
		[InlineData(Encryption.Aes128Bit)]
		[InlineData(Encryption.Triple)]
		public void Password_zip_unzips_with_it_and_refuses_a_wrong_one(Encryption encryption)
		{
			var archive = new Archive { Password = "s3cret", DefaultEncryption = encryption, IncludeSubs = true };
			archive.QuickZip(MakeSource(), P("enc.zip"));
			// The plain text must not appear in the archive, so the item data is encrypted.
			Assert.DoesNotContain("hello world", File.ReadAllText(P("enc.zip")));

			archive.QuickUnzip(P("enc.zip"), P("good"));
			Assert.Equal(text, File.ReadAllBytes(P("good", "a.txt")));
			// Streamed in, each entry inflates by its own method, not by the reader's default.
			var reader = new Archive { Password = "s3cret", DefaultEncryption = encryption, DefaultCompressionMethod = CompressionMethod.Store, DestinationDirectory = P("streamed") };
			byte[] zip = File.ReadAllBytes(P("enc.zip"));
			reader.Write(zip, 0, zip.Length);
			Assert.Equal(text, File.ReadAllBytes(P("streamed", "a.txt")));

			var warnings = new List<ErrorCode>();
			archive.Exception += (s, e) => warnings.Add(((ZipException)e.Exception).ErrorCode);
			archive.Password = "wrong";
			archive.QuickUnzip(P("enc.zip"), P("bad"));
			// The random header's check (one byte standard, two AES) lets a wrong password through 1 time in 256
			// (65,536) per item; the inflater, the CRC or the AES code then refuses the garbage. The kept
			// archive's check bytes refuse "wrong".
			Assert.Equal(2, warnings.Count);
			// Two items, so exactly two warnings, each one of the three codes a wrong password can
			// end in.
			Assert.All(warnings, code => Assert.Contains(code, new[] { ErrorCode.InvalidPassword, ErrorCode.CorruptData, ErrorCode.CRCMismatch }));
			warnings.Clear();
			archive.QuickUnzip(S3cret(encryption), P("bad2"));
			// Unlike the run-by-run archive above, the kept archives always fail the password
			// check, so both codes are InvalidPassword.
			Assert.Equal(new[] { ErrorCode.InvalidPassword, ErrorCode.InvalidPassword }, warnings.ToArray());
			// An item set to another encryption for its next Zip still unzips by the one it is stored with.
			archive.Password = "s3cret";
			archive.Open(S3cret(encryption));
			foreach (ArchiveItem item in archive.Items) item.Encryption = Encryption.Aes192Bit;
			archive.Unzip(P("changed"));
			Assert.Equal(binary, File.ReadAllBytes(P("changed", "b.bin")));
			archive.Clear();
			// Only standard encryption has an archive from the other tool to check.
			if (encryption != Encryption.Standard) return;
			// a.txt and sub/b.bin zipped by `zip -P s3cret`: bit 3 set, so the header ends with the time's high byte, not the CRC's.
			string byZip = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "made-by-zip-s3cret.zip");
			warnings.Clear();
			archive.Password = "s3cret";
			archive.QuickUnzip(byZip, P("zip"));
			Assert.Equal(text, File.ReadAllBytes(P("zip", "a.txt")));
			Assert.Equal(binary, File.ReadAllBytes(P("zip", "b.bin")));
			archive.Password = "wrong";
			archive.QuickUnzip(byZip, P("bad3"));
			// The successful unzip at 848 adds no warnings, so the array holds only the two from
			// bad3.
			Assert.Equal(new[] { ErrorCode.InvalidPassword, ErrorCode.InvalidPassword }, warnings.ToArray());
		}

		[Fact]
		public void Begin_calls_report_progress_and_end()
		{
			var archive = new Archive { IncludeSubs = true };
			var statuses = new List<Status>();
			var ended = new AutoResetEvent(false);
			// Starts non-null so Assert.Null proves the end handlers assigned the reported value.
			ZipException zipError = new ZipException(ErrorCode.OK), unzipError = zipError;
			// Progress is raised off the test thread, so the list is locked.
			archive.Progress += (s, e) => { lock (statuses) statuses.Add(e.Status); };
			archive.EndZip += (s, e) => { zipError = e.Exception; ended.Set(); };
			archive.EndUnzip += (s, e) => { unzipError = e.Exception; ended.Set(); };

			archive.BeginQuickZip(MakeSource(), P("async.zip"), null);
			// AutoResetEvent resets after each wait, so the second wait needs a second end event;
			// 20000 ms bounds each wait.
			Assert.True(ended.WaitOne(20000));
			archive.BeginQuickUnzip(P("async.zip"), P("out"), "state");
			Assert.True(ended.WaitOne(20000));

			Assert.Null(zipError);
			Assert.Null(unzipError);
			Assert.Equal(binary, File.ReadAllBytes(P("out", "b.bin")));
			Assert.Equal(new[] { Status.BeginZip, Status.EndZip, Status.BeginUnzip, Status.EndUnzip },
				statuses.Where(st => st != Status.Zipping && st != Status.Unzipping).ToArray());
		}

		[Fact]
		public void Begin_without_an_end_handler_is_refused()
		{
			// With no EndUnzip handler the call is refused with InvalidOperationException; x.zip
			// does not exist.
			Assert.Throws<InvalidOperationException>(() => new Archive().BeginQuickUnzip(P("x.zip"), P("out"), null));
		}

		[Fact]
		public void Missing_or_truncated_archive_gives_its_ZipException()
		{
			var archive = new Archive();
			Assert.Equal(ErrorCode.FileNotFound, Assert.Throws<ZipException>(() => archive.QuickUnzip(P("none.zip"), P("out"))).ErrorCode);

			byte[] zip = File.ReadAllBytes(MadeByZip);
			File.WriteAllBytes(P("cut.zip"), zip.Take(zip.Length / 2).ToArray());
			// The end of central directory record sits at the end of a zip, so keeping the first
			// half loses it.
			Assert.Equal(ErrorCode.EndOfCentralDirectoryNotFound, Assert.Throws<ZipException>(() => archive.Open(P("cut.zip"))).ErrorCode);
		}

		[Theory]
		[InlineData(CompressionMethod.Store, ErrorCode.CRCMismatch)]
		[InlineData(CompressionMethod.Deflate, ErrorCode.CorruptData)]
		public void Corrupt_item_data_is_reported_and_the_rest_unzipped(CompressionMethod method, ErrorCode expected)
		{
			var archive = new Archive { IncludeSubs = true, DefaultCompressionMethod = method };
			archive.QuickZip(MakeSource(), P("ok.zip"));
			byte[] zip = File.ReadAllBytes(P("ok.zip"));
			// The first byte of a.txt's data, after its name: stored, 'h' turns 'n'; deflated, the block type turns the reserved 11.
			zip[IndexOf(zip, System.Text.Encoding.ASCII.GetBytes("a.txt")) + 5] |= 6;
			File.WriteAllBytes(P("bad.zip"), zip);

			var warnings = new List<ErrorCode>();
			archive.Exception += (s, e) => warnings.Add(((ZipException)e.Exception).ErrorCode);
			archive.QuickUnzip(P("bad.zip"), P("out"));
			// Exactly one warning, for a.txt; b.bin still unzips below.
			Assert.Equal(new[] { expected }, warnings.ToArray());
			Assert.Equal(binary, File.ReadAllBytes(P("out", "b.bin")));
		}

		/// <summary>
		/// Returns the first offset where part occurs in data, or -1 if it does not occur.
		/// </summary>
		private static int IndexOf(byte[] data, byte[] part)
		{
			for (int i = 0; i + part.Length <= data.Length; i++)
				if (data.Skip(i).Take(part.Length).SequenceEqual(part)) return i;
			return -1;
		}

		[Fact]
		public void Gzip_file_unzips_to_its_data()
		{
			using (var gz = new NetZip.GZipStream(File.Create(P("b.bin.gz")), NetZip.CompressionMode.Compress))
				gz.Write(binary, 0, binary.Length);
			var archive = new Archive();
			archive.Open(P("b.bin.gz"));
			Assert.Equal(Format.Gzip, archive.Format);
			// The single gzip item reports the full 3000 uncompressed bytes.
			Assert.Equal(3000, archive[0].Size);
			archive.Unzip(P("out"));
			Assert.Equal(binary, File.ReadAllBytes(P("out", "b.bin")));
			// A gzip archive takes no new items.
			Assert.Equal(ErrorCode.GzipFormatCompressionNotSupported, Assert.Throws<ZipException>(() => archive.Add(P("out", "b.bin"))).ErrorCode);
			archive.Clear();
		}

		[Fact]
		public void Wrong_index_missing_folder_and_no_destination_are_refused()
		{
			var archive = new Archive();
			Assert.Equal(ErrorCode.ItemIndexOutOfRange, Assert.Throws<ZipException>(() => archive.RemoveAt(0)).ErrorCode);
			// An empty archive has no index 1 to insert at.
			Assert.Equal(ErrorCode.ItemIndexOutOfRange, Assert.Throws<ZipException>(() => archive.Insert(1, P("a"))).ErrorCode);
			Assert.Equal(ErrorCode.InvalidDirectory, Assert.Throws<ZipException>(() => archive.Add(P("nofolder", "*.txt"))).ErrorCode);
			Assert.Equal(ErrorCode.DestinationEmpty, Assert.Throws<ZipException>(() => archive.Zip("")).ErrorCode);
		}

		[Fact]
		public void Read_of_an_archive_with_no_items_gives_an_empty_zip()
		{
			var archive = new Archive();
			var zip = new MemoryStream();
			var buffer = new byte[8192];
			int n;
			while ((n = archive.Read(buffer, 0, buffer.Length)) > 0) zip.Write(buffer, 0, n);
			zip.Position = 0;
			Assert.Empty(ReadWithFramework(zip));
		}

		[Fact]
		public void Write_by_chunks_that_end_where_an_item_ends_keeps_every_item()
		{
			new Archive { IncludeSubs = true }.QuickZip(MakeSource(), P("two.zip"));
			byte[] zip = File.ReadAllBytes(P("two.zip"));
			// The first chunk ends with a.txt's data; the reused buffer holds zeros past it.
			int end = 30 + BitConverter.ToUInt16(zip, 26) + BitConverter.ToUInt16(zip, 28) + BitConverter.ToInt32(zip, 18);
			var buffer = new byte[zip.Length];
			Array.Copy(zip, buffer, end);
			var reader = new Archive { DestinationDirectory = P("chunks") };
			reader.Write(buffer, 0, end);
			reader.Write(zip, end, zip.Length - end);
			// Three items are listed, the middle one with an empty name, so the chunk boundary
			// lost none of them.
			Assert.Equal(new[] { "a.txt", "", "b.bin" }, reader.Items.Cast<ArchiveItem>().Select(i => i.Name));
			Assert.Equal(binary, File.ReadAllBytes(P("chunks", "b.bin")));
		}
	}

	public class LicenceTests
	{
		[Fact]
		public void At_run_time_an_Archive_is_refused_its_licence()
		{
			// A plain LicenseContext stands for run time, where the constructor throws
			// LicenseException.
			LicenseManager.CurrentContext = new LicenseContext();
			try
			{
				Assert.Throws<LicenseException>(() => new Archive());
			}
			finally
			{
				// Restored in finally, because the context is global and the tests that follow
				// need design time.
				LicenseManager.CurrentContext = new DesigntimeLicenseContext();
			}
		}
	}
}
