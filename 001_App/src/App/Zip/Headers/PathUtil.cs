using System;
using System.IO;
using System.Text;

namespace App.Zip.Headers
{
	/// <summary>
	/// Little-endian reading and writing of header fields, DOS date and time, and the path helpers
	/// that the archive and its headers share. Names are stored one byte per character (ISO-8859-1),
	/// so a name's byte length equals its character count.
	/// </summary>
	internal class PathUtil
	{
		private static readonly Encoding NameEncoding = Encoding.GetEncoding(28591);

		// Writes the low 4 bytes of value.
		internal static void WriteUInt32(byte[] buffer, ref int pos, long value)
		{
			buffer[pos++] = (byte)value;
			buffer[pos++] = (byte)(value >> 8);
			buffer[pos++] = (byte)(value >> 16);
			buffer[pos++] = (byte)(value >> 24);
		}

		// Writes the low 2 bytes of value.
		internal static void WriteUInt16(byte[] buffer, ref int pos, int value)
		{
			buffer[pos++] = (byte)value;
			buffer[pos++] = (byte)(value >> 8);
		}

		// Writes 8 bytes.
		internal static void WriteInt64(byte[] buffer, ref int pos, long value)
		{
			WriteUInt32(buffer, ref pos, value);
			WriteUInt32(buffer, ref pos, value >> 32);
		}

		// Writes length characters of text, one byte each.
		internal static void WriteString(byte[] buffer, ref int pos, string text, int length)
		{
			pos += NameEncoding.GetBytes(text, 0, length, buffer, pos);
		}

		// Writes length characters of text as UTF-16LE.
		internal static void WriteUnicodeString(byte[] buffer, ref int pos, string text, int length)
		{
			pos += Encoding.Unicode.GetBytes(text, 0, length, buffer, pos);
		}

		// Reads 2 bytes.
		internal static int ReadUInt16(byte[] buffer, ref int pos)
		{
			int value = buffer[pos] | (buffer[pos + 1] << 8);
			pos += 2;
			return value;
		}

		// Reads 4 bytes as a signed int.
		internal static int ReadInt32Unchecked(byte[] buffer, ref int pos)
		{
			int value = buffer[pos] | (buffer[pos + 1] << 8) | (buffer[pos + 2] << 16) | (buffer[pos + 3] << 24);
			pos += 4;
			return value;
		}

		// Reads 4 bytes as an unsigned value.
		internal static long ReadUInt32(byte[] buffer, ref int pos)
		{
			return (long)(uint)ReadInt32Unchecked(buffer, ref pos);
		}

		// Reads 8 bytes.
		internal static long ReadInt64(byte[] buffer, ref int pos)
		{
			long low = ReadUInt32(buffer, ref pos);
			long high = ReadUInt32(buffer, ref pos);
			return low | (high << 32);
		}

		// Reads length bytes as text, one character each.
		internal static string ReadString(byte[] buffer, ref int pos, int length)
		{
			string text = NameEncoding.GetString(buffer, pos, length);
			pos += length;
			return text;
		}

		// Reads length UTF-16LE characters.
		internal static string ReadUnicodeString(byte[] buffer, ref int pos, int length)
		{
			string text = Encoding.Unicode.GetString(buffer, pos, length * 2);
			pos += length * 2;
			return text;
		}

		internal static int ReadInt32(byte[] buffer, ref int pos)
		{
			// Fewer than 4 bytes left reads as 0, which matches no signature.
			if (pos < 0 || pos + 4 > buffer.Length) return 0;
			return ReadInt32Unchecked(buffer, ref pos);
		}

		// DOS date and time of a DateTime.
		internal static void ToDosDateTime(DateTime value, ref int dosDate, ref int dosTime)
		{
			if (value.Year < 1980) value = new DateTime(1980, 1, 1);
			dosDate = ((value.Year - 1980) << 9) | (value.Month << 5) | value.Day;
			dosTime = (value.Hour << 11) | (value.Minute << 5) | (value.Second / 2);
		}

		// The DateTime of a DOS date and time; an invalid pair gives 1 January 1980.
		internal static DateTime FromDosDateTime(int dosDate, int dosTime)
		{
			try
			{
				return new DateTime(((dosDate >> 9) & 0x7f) + 1980, (dosDate >> 5) & 0x0f, dosDate & 0x1f,
					(dosTime >> 11) & 0x1f, (dosTime >> 5) & 0x3f, (dosTime & 0x1f) * 2);
			}
			catch (ArgumentOutOfRangeException)
			{
				return new DateTime(1980, 1, 1);
			}
		}

		internal static void GetFileNameAndPath(string fullName, ref string fileName, ref string path)
		{
			SplitPath(fullName, ref fileName, ref path);
		}

		// Splits at the last '/' or '\': the directory keeps its separator, and a name that ends in
		// a separator has an empty file name.
		internal static void SplitPath(string fullName, ref string fileName, ref string directory)
		{
			if (fullName == null) fullName = "";
			int last = fullName.LastIndexOfAny(new char[] { '/', '\\' });
			directory = fullName.Substring(0, last + 1);
			fileName = fullName.Substring(last + 1);
		}

		internal static bool EndsWithSeparator(string path)
		{
			return path.EndsWith("/") || path.EndsWith("\\");
		}

		internal static bool EndsWithDirectorySeparator(string path)
		{
			return EndsWithSeparator(path);
		}

		// Makes a path fit to store in an archive: single '/' separators, no drive, no leading '/' or "./".
		internal static void ConfigurePath(ref string path)
		{
			path = path.Replace('\\', '/');
			while (path.Contains("//")) path = path.Replace("//", "/");
			if (path.Length >= 2 && path[1] == ':') path = path.Substring(2);
			while (path.StartsWith("./")) path = path.Substring(2);
			path = path.TrimStart('/');
		}

		internal static bool NeedsUnicode(string text)
		{
			foreach (char c in text)
			{
				if (c > 0x7f) return true;
			}
			return false;
		}

		// Opens a file; null when it cannot be opened.
		internal static FileStream OpenFile(string path, FileMode mode, FileAccess access, FileShare share)
		{
			try
			{
				return new FileStream(path, mode, access, share);
			}
			catch (IOException)
			{
				return null;
			}
			catch (UnauthorizedAccessException)
			{
				return null;
			}
		}

		// The bytes before the data: the 12-byte header of the standard encryption, or the AES salt
		// and the 2-byte password verifier.
		internal static int GetEncryptionHeaderSize(Briderix.CalriTo.Zip.Encryption encryption)
		{
			switch (encryption)
			{
				case Briderix.CalriTo.Zip.Encryption.Standard: return ZipConstants.TraditionalEncryptionHeaderSize;
				case Briderix.CalriTo.Zip.Encryption.Aes128Bit: return ZipConstants.SaltSize8 + 2;
				case Briderix.CalriTo.Zip.Encryption.Aes192Bit: return 12 + 2;
				case Briderix.CalriTo.Zip.Encryption.Triple: return 16 + 2;
				default: return 0;
			}
		}

		// The AES authentication code after the data.
		internal static int GetAuthenticationCodeSize(Briderix.CalriTo.Zip.Encryption encryption)
		{
			return (encryption > Briderix.CalriTo.Zip.Encryption.Standard && encryption <= Briderix.CalriTo.Zip.Encryption.Triple) ? Briderix.CalriTo.Zip.AesCtrTransform.MacLength : 0;
		}
	}
}
