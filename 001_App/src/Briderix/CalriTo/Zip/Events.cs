using System;

namespace Briderix.CalriTo.Zip
{
	public delegate void ProgressEventHandler(object sender, ProgressEventArgs e);
	public delegate void SpanProgressEventHandler(object sender, ProgressEventArgs e);
	public delegate void DiskEventHandler(object sender, DiskEventArgs e);
	public delegate void ExceptionEventHandler(object sender, ExceptionEventArgs e);
	public delegate void EndEventHandler(object sender, EndEventArgs e);

	/// <summary>
	/// Reports the progress of a zip or unzip operation.
	/// </summary>
	public class ProgressEventArgs : EventArgs
	{
		private Status status;
		private ArchiveItem item;
		private int itemIndex = -1;
		private long processedItemBytes;
		private long processedTotalBytes;
		private long totalBytes;

		public ProgressEventArgs(Status status, ArchiveItem item, long processedItemBytes)
		{
			this.status = status;
			this.item = item;
			this.processedItemBytes = processedItemBytes;
		}

		public Status Status { get { return status; } set { status = value; } }
		public ArchiveItem Item { get { return item; } }
		public int ItemIndex { get { return itemIndex; } set { itemIndex = value; } }
		public long ProcessedItemBytes { get { return processedItemBytes; } set { processedItemBytes = value; } }
		public long ProcessedTotalBytes { get { return processedTotalBytes; } set { processedTotalBytes = value; } }
		public long TotalBytes { get { return totalBytes; } set { totalBytes = value; } }
	}

	/// <summary>
	/// Raised when spanning needs the next volume (for example a fresh removable disk).
	/// </summary>
	public class DiskEventArgs : EventArgs
	{
		private int volume;
		private string fileName;

		public DiskEventArgs(int volume, string fileName)
		{
			this.volume = volume;
			this.fileName = fileName;
		}

		/// <summary>The number of the volume about to be written (0 is the first).</summary>
		public int Volume { get { return volume; } }
		/// <summary>The file the volume is written to.</summary>
		public string FileName { get { return fileName; } }
	}

	/// <summary>
	/// Reports a non-fatal error met while processing an item.
	/// </summary>
	public class ExceptionEventArgs : EventArgs
	{
		private int itemIndex;
		private Exception exception;

		public ExceptionEventArgs(int itemIndex, Exception exception)
		{
			this.itemIndex = itemIndex;
			this.exception = exception;
		}

		public int ItemIndex { get { return itemIndex; } }
		public Exception Exception { get { return exception; } }
	}

	/// <summary>
	/// Raised when a Begin... operation completes; Exception is null on success.
	/// </summary>
	public class EndEventArgs : EventArgs
	{
		private ZipException exception;
		private object state;

		public EndEventArgs(ZipException exception, object state)
		{
			this.exception = exception;
			this.state = state;
		}

		public ZipException Exception { get { return exception; } }
		public object State { get { return state; } }
	}
}
