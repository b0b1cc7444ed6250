namespace Briderix.CalriTo.Zip
{
	/// <summary>
	/// The settings for spanning an archive over several volumes. A volume is filled up to the
	/// free space of the drive that holds it; the Disk event is raised before each further volume.
	/// </summary>
	public class SpanConfiguration
	{
		private Archive parent;

		internal Archive Parent
		{
			get { return parent; }
			set { parent = value; }
		}
	}

	/// <summary>
	/// The settings stored in a self-extracting archive, read back by its extractor.
	/// </summary>
	public class SelfExtractConfiguration
	{
		private string caption = "";
		private string path = "";
		private bool enablePath = true;
		private Overwrite overwrite = Overwrite.Never;
		private bool enableOverwrite = true;
		private bool preservePath = true;
		private bool enablePreservePath = true;

		/// <summary>The caption of the extractor's window.</summary>
		public string Caption { get { return caption; } set { caption = value ?? ""; } }
		/// <summary>The folder proposed for extraction.</summary>
		public string Path { get { return path; } set { path = value ?? ""; } }
		/// <summary>Whether the user may change the folder.</summary>
		public bool EnablePath { get { return enablePath; } set { enablePath = value; } }
		/// <summary>Whether existing files are replaced.</summary>
		public Overwrite Overwrite { get { return overwrite; } set { overwrite = value; } }
		/// <summary>Whether the user may change the overwrite choice.</summary>
		public bool EnableOverwrite { get { return enableOverwrite; } set { enableOverwrite = value; } }
		/// <summary>Whether the items' paths are kept.</summary>
		public bool PreservePath { get { return preservePath; } set { preservePath = value; } }
		/// <summary>Whether the user may change the path choice.</summary>
		public bool EnablePreservePath { get { return enablePreservePath; } set { enablePreservePath = value; } }
	}
}
