using System;

namespace Briderix.CalriTo.Zip
{
	/// <summary>
	/// The exception raised by the archive, with the <see cref="ErrorCode"/> that tells what failed.
	/// </summary>
	[Serializable]
	public class ZipException : Exception
	{
		private ErrorCode errorCode;

		public ZipException(ErrorCode code) : this(code, null)
		{
		}

		public ZipException(ErrorCode code, Exception innerException)
			: base(innerException != null ? code.ToString() + ": " + innerException.Message : code.ToString(), innerException)
		{
			errorCode = code;
		}

		/// <summary>
		/// Gets the code of the error.
		/// </summary>
		public ErrorCode ErrorCode
		{
			get { return errorCode; }
		}

		// Any other exception met during an operation is handed on as a ZipException; a missing
		// file or folder keeps its meaning as FileNotFound.
		internal static ZipException From(Exception ex)
		{
			if (ex is System.Reflection.TargetInvocationException && ex.InnerException != null) ex = ex.InnerException;
			if (ex is ZipException) return (ZipException)ex;
			if (ex is System.IO.FileNotFoundException || ex is System.IO.DirectoryNotFoundException) return new ZipException(ErrorCode.FileNotFound, ex);
			if (ex is System.IO.InvalidDataException) return new ZipException(ErrorCode.CorruptData, ex);
			return new ZipException(ErrorCode.UnexpectedError, ex);
		}
	}
}
