/*
 * Compresses and decompresses raw deflate data over another stream. Both classes are one-direction
 * ForwardOnlyStreams. CompressingStream pushes written bytes through a DeflateStream, and its
 * Flush ends the compressed data. InflatingStream decompresses in two ways. Read pulls compressed
 * bytes from the inner stream. Write hands compressed bytes through a bounded BytePipe to a
 * background thread, which inflates them into the inner stream. Its Flush marks the pipe complete,
 * joins the thread and rethrows any error the thread met as a ZipException.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Threading;

namespace Briderix.CalriTo.Zip
{
	/// <summary>
	/// Deflates the bytes written to it into another stream. Flush ends the deflated data.
	/// </summary>
	internal class CompressingStream : ForwardOnlyStream
	{
		private Stream inner;
		/// <summary>
		/// Built with leaveOpen true, so disposing it in Flush writes the final block without
		/// closing inner; null afterwards marks the data as ended.
		/// </summary>
		private DeflateStream deflater;
		private bool leaveOpen;

		public CompressingStream(Stream inner, CompressionLevel level, bool leaveOpen)
		{
			this.inner = inner;
			this.leaveOpen = leaveOpen;
			// Low maps to Fastest, while Medium and High both map to Optimal.
			System.IO.Compression.CompressionLevel deflateLevel = (level == CompressionLevel.Low)
				? System.IO.Compression.CompressionLevel.Fastest : System.IO.Compression.CompressionLevel.Optimal;
			deflater = new DeflateStream(inner, deflateLevel, true);
		}

		public override void Write(byte[] buffer, int offset, int count)
		{
			if (deflater == null) throw new InvalidOperationException("The compressed data has been ended by Flush.");
			deflater.Write(buffer, offset, count);
		}

		public override void Flush()
		{
			if (deflater != null)
			{
				// Disposing the deflater writes its last block. Because the field is then null, a
				// second Flush, such as the one Dispose makes, only flushes inner.
				deflater.Dispose();
				deflater = null;
			}
			inner.Flush();
		}

		public override bool CanRead { get { return false; } }
		public override bool CanWrite { get { return true; } }

		protected override void Dispose(bool disposing)
		{
			// inner is null after the first Dispose, so a repeated Dispose neither flushes nor
			// closes again.
			if (disposing && inner != null)
			{
				Flush();
				if (!leaveOpen) inner.Close();
			}
			inner = null;
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// Inflates deflated data. Read inflates what it reads from the inner stream; Write takes
	/// deflated bytes and writes the inflated bytes to the inner stream (a worker thread runs the
	/// inflater over the written bytes), and Flush waits until all of them are written.
	/// </summary>
	internal class InflatingStream : ForwardOnlyStream
	{
		private Stream inner;
		private bool leaveOpen;
		private DeflateStream reader;
		private BytePipe pipe;
		private Thread worker;
		private Exception workerError;

		public InflatingStream(Stream inner, bool leaveOpen)
		{
			this.inner = inner;
			this.leaveOpen = leaveOpen;
		}

		public override int Read(byte[] buffer, int offset, int count)
		{
			// Built on the first Read, so a stream used only for writing never creates one;
			// leaveOpen true leaves closing inner to Dispose.
			if (reader == null) reader = new DeflateStream(inner, CompressionMode.Decompress, true);
			return reader.Read(buffer, offset, count);
		}

		public override void Write(byte[] buffer, int offset, int count)
		{
			// The first Write starts the worker and its pipe. A background thread does not keep
			// the process alive if Flush is never called.
			if (worker == null)
			{
				pipe = new BytePipe();
				worker = new Thread(Inflate);
				worker.IsBackground = true;
				worker.Start();
			}
			// A failure on the worker surfaces at the next Write, before more bytes are queued, or
			// at Flush.
			ThrowWorkerError();
			pipe.Put(buffer, offset, count);
		}

		private void Inflate()
		{
			try
			{
				// Reads from the pipe. The loop ends when the pipe returns 0, that is, once it is
				// complete or abandoned and drained.
				using (DeflateStream inflater = new DeflateStream(pipe, CompressionMode.Decompress, true))
				{
					byte[] buffer = new byte[8192];
					int read;
					while ((read = ReadInflated(inflater, buffer)) > 0)
					{
						inner.Write(buffer, 0, read);
					}
				}
			}
			catch (Exception ex)
			{
				// Kept for the writing thread; ThrowWorkerError converts it to a ZipException.
				workerError = ex;
			}
			finally
			{
				// Runs on success and failure alike: it wakes a writer blocked in Put and makes
				// later Puts drop their chunks, so the writing thread never waits on a stopped
				// worker.
				pipe.Abandon();
			}
		}

		// Mono's inflater reports corrupt data as a plain IOException (the framework's as InvalidDataException);
		// it reads only the pipe, which raises none, so an IOException of this read is the data's.
		private static int ReadInflated(DeflateStream inflater, byte[] buffer)
		{
			try
			{
				return inflater.Read(buffer, 0, buffer.Length);
			}
			catch (IOException ex)
			{
				throw new ZipException(ErrorCode.CorruptData, ex);
			}
		}

		private void ThrowWorkerError()
		{
			if (workerError != null)
			{
				Exception ex = workerError;
				// Cleared first so the same error is thrown only once.
				workerError = null;
				throw ZipException.From(ex);
			}
		}

		public override void Flush()
		{
			if (worker != null)
			{
				// Complete lets the pipe's Read return 0 once the queue empties, which ends the
				// inflate loop. Join then waits until the last inflated bytes are written to
				// inner, before inner.Flush runs.
				pipe.Complete();
				worker.Join();
				worker = null;
				ThrowWorkerError();
			}
			inner.Flush();
		}

		public override bool CanRead { get { return inner != null && inner.CanRead; } }
		public override bool CanWrite { get { return inner != null && inner.CanWrite; } }

		protected override void Dispose(bool disposing)
		{
			if (disposing && inner != null)
			{
				try
				{
					Flush();
				}
				finally
				{
					if (reader != null) reader.Dispose();
					if (!leaveOpen) inner.Close();
					inner = null;
				}
			}
			base.Dispose(disposing);
		}

		// Hands chunks from the writing thread to the inflater's thread, holding a few at most.
		private class BytePipe : ForwardOnlyStream
		{
			/// <summary>
			/// Caps memory at 16 queued chunks; Put waits while the queue is full.
			/// </summary>
			private const int MaxChunks = 16;
			private readonly Queue<byte[]> chunks = new Queue<byte[]>();
			private byte[] current;
			private int currentOffset;
			private bool complete;
			private bool abandoned;

			public void Put(byte[] buffer, int offset, int count)
			{
				if (count <= 0) return;
				// Copied because the caller may reuse its buffer as soon as Write returns.
				byte[] chunk = new byte[count];
				Buffer.BlockCopy(buffer, offset, chunk, 0, count);
				lock (chunks)
				{
					while (chunks.Count >= MaxChunks && !abandoned) Monitor.Wait(chunks);
					// Once abandoned, the chunk is dropped rather than queued.
					if (abandoned) return;
					chunks.Enqueue(chunk);
					Monitor.PulseAll(chunks);
				}
			}

			public void Complete()
			{
				lock (chunks)
				{
					complete = true;
					Monitor.PulseAll(chunks);
				}
			}

			public void Abandon()
			{
				lock (chunks)
				{
					abandoned = true;
					chunks.Clear();
					Monitor.PulseAll(chunks);
				}
			}

			public override int Read(byte[] buffer, int offset, int count)
			{
				// A chunk is served across several reads. For example, a 20000-byte chunk read
				// 8192 bytes at a time gives 8192, 8192 and 3616 bytes before the next chunk is
				// dequeued.
				if (current == null || currentOffset == current.Length)
				{
					lock (chunks)
					{
						while (chunks.Count == 0 && !complete && !abandoned) Monitor.Wait(chunks);
						// Chunks still queued after Complete are still handed out; 0 comes only
						// when the queue is empty and the pipe is complete or abandoned.
						if (chunks.Count == 0) return 0;
						current = chunks.Dequeue();
						currentOffset = 0;
						// Wakes a writer waiting in Put for room in the queue.
						Monitor.PulseAll(chunks);
					}
				}
				int n = Math.Min(count, current.Length - currentOffset);
				Buffer.BlockCopy(current, currentOffset, buffer, offset, n);
				currentOffset += n;
				return n;
			}

			public override bool CanRead { get { return true; } }
			public override bool CanWrite { get { return false; } }
			public override void Flush() { }
		}
	}
}
