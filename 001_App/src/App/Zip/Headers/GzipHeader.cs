using System;
using System.Text;
using System.IO;

namespace App.Zip.Headers
{
	internal class GzipHeader : EntryHeader
	{
		protected Int32 HeaderCrcValue;  // header CRC16, present when bit 1 of the flags is set
		private bool isText;  // [bit 0] if set, the file is probably text
		private bool hasHeaderCrc;  // [bit 1] if set, the header is crc checksummed
		private bool hasExtraField;  // [bit 2] if set, the extra field is present
		private bool hasFileName;  // [bit 3] if set, the filename is present
		private bool hasComment;  // [bit 4] if set, the Header Comment text is present.
		protected string CommentText;  // gzip Header Comment
		protected Briderix.CalriTo.Zip.CompressionMethod Method;  // File compression method

		public Int32 HeaderCRC
		{
			get { return HeaderCrcValue; }
			set { HeaderCrcValue = value; }
		}

		public string Comment
		{
			get { return CommentText; }
			set { CommentText = value; }
		}

		public Briderix.CalriTo.Zip.CompressionMethod CompressionMethod
		{
			get { return Method; }
			set { Method = value; }
		}

		internal GzipHeader()
		{
			CommentText = "";
			HeaderCrcValue = 0;
			crc = 0;
		}

		public override void Build(Stream headerStream)
		{
			WriteHeader(ref headerStream);
		}

		// Writes the gzip header to the stream.
		private void WriteHeader(ref Stream stream)
		{

			//We write it to the stream
			stream.WriteByte(31);//ID1
			stream.WriteByte(139);//ID2
			stream.WriteByte(ZipConstants.DeflateMethod);// CM deflate   
			int flags = 0;

			if (Name != "")
			{
				flags = flags + 8;
			}
			if (CommentText != "")
			{
				flags = flags + 16;
			}
			stream.WriteByte(Convert.ToByte(flags));

			byte[] time2 = new byte[4];
			int pos = 0;
			DateTime unix = new DateTime(1970, 1, 1, 0, 0, 0);
			long unixDate = (LastModified.Ticks - unix.Ticks) / 10000000;  // get the seconds time.

			PathUtil.WriteUInt32(time2, ref pos, unixDate);
			stream.Write(time2, 0, 4);  //MTIME  LITTLE  ENDIAN 

			//
			stream.WriteByte(0);//XFL      
			stream.WriteByte(0);//OS         


			if (Name != "")
			{
				time2 = new Byte[path.Length + name.Length];
				time2 = Encoding.GetEncoding(28591).GetBytes(path + name);
				stream.Write(time2, 0, path.Length + name.Length);
				stream.WriteByte(0);//terminator
			}
			if (CommentText != "")
			{
				time2 = new Byte[CommentText.Length];
				time2 = Encoding.GetEncoding(28591).GetBytes(CommentText);
				stream.Write(time2, 0, CommentText.Length);
				stream.WriteByte(0);//terminator
			}
		}

		public override bool Load(Stream srcStream)
		{
			if (!ReadTrailer(srcStream))
			{
				return false;
			}

			if (!ReadHeader(srcStream))
			{
				return false;
			}
			return true;
		}

		// this reads the raw gzip header itself.
		private bool ReadHeader(Stream stream)
		{

			try
			{
				stream.Position = 0;
				int flagByte;
				if (stream.ReadByte() != 0x1f) return false;//ID1
				if (stream.ReadByte() != 0x8b) return false;//ID2
				if (stream.ReadByte() != ZipConstants.DeflateMethod) return false;//CM compression deflate
				Method = Briderix.CalriTo.Zip.CompressionMethod.Deflate;
				flagByte = stream.ReadByte();//FLG
				isText = Convert.ToBoolean(0x01 & flagByte);//Text
				hasHeaderCrc = Convert.ToBoolean(0x02 & flagByte);//Header CRC
				hasExtraField = Convert.ToBoolean(0x04 & flagByte);//Extra field
				hasFileName = Convert.ToBoolean(0x08 & flagByte);//Filename
				hasComment = Convert.ToBoolean(0x10 & flagByte);//Comment
				byte[] buffer = new byte[4];
				int i = 0;
				stream.Read(buffer, 0, 4);
				Int64 MTime = PathUtil.ReadUInt32(buffer, ref i);
				DateTime unix = new DateTime(1970, 1, 1, 0, 0, 0);
				LastModified = new DateTime(unix.Ticks + (MTime * 10000000));  // get the seconds time.
				stream.Position = stream.Position + 2;//XFL & OS
				if (hasExtraField)
				{
					buffer = new byte[2];
					i = 0;
					stream.Read(buffer, 0, 2);
					int extraLength = PathUtil.ReadUInt16(buffer, ref i);
					stream.Position = stream.Position + extraLength;//Skip the extra field
				}
				if (hasFileName)
				{
					string filename = "";
					int c = -1;
					do
					{
						c = stream.ReadByte();
						filename = filename + Convert.ToChar(c);
					}
					while (c > 0);
					filename = filename.TrimEnd(new char[] { (char)0 });
					PathUtil.SplitPath(filename, ref name, ref path);
				}
				else if (stream.GetType() == typeof(System.IO.FileStream))
				{
					int nameStart = ((System.IO.FileStream)stream).Name.LastIndexOf("\\") + 1;
					int nameLength = ((System.IO.FileStream)stream).Name.LastIndexOf('.') - nameStart;
					name = ((System.IO.FileStream)stream).Name.Substring(nameStart, nameLength);
				}
				if (hasComment)
				{
					int d = -1;
					do
					{
						d = stream.ReadByte();
						CommentText = CommentText + Convert.ToChar(d);
					}
					while (d > 0);
					CommentText = CommentText.TrimEnd(new char[] { (char)0 });
				}
				if (hasHeaderCrc)
				{
					buffer = new byte[2];
					i = 0;
					stream.Read(buffer, 0, 2);
					HeaderCrcValue = PathUtil.ReadUInt16(buffer, ref i);
				}


				CompressedSize = stream.Length - stream.Position - 8;

			}
			catch
			{
				return false;
			}
			return true;
		}

		//this reads the trailer that follows the embedded file
		private bool ReadTrailer(Stream stream)
		{
			try
			{
				stream.Position = stream.Length - 8;
				Byte[] buffer = new Byte[8];
				int i = 0;
				stream.Read(buffer, 0, 8);
				crc = PathUtil.ReadUInt32(buffer, ref i);//Crc32
				Size = PathUtil.ReadUInt32(buffer, ref i);//UncompressedSize
				return true;
			}
			catch
			{
				return false;
			}
		}
	}
}
