using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using App.Zip.Headers;

namespace Briderix.CalriTo.Zip
{
	/// <summary>
	/// The keys of the standard (traditional PKWARE) zip encryption.
	/// </summary>
	internal class ZipCryptoKeys
	{
		private uint key0 = 0x12345678;
		private uint key1 = 0x23456789;
		private uint key2 = 0x34567890;

		public ZipCryptoKeys(string password)
		{
			foreach (byte b in Encoding.UTF8.GetBytes(password ?? "")) Update(b);
		}

		private void Update(byte plain)
		{
			key0 = UtilityStream.UpdateCrc(key0, plain);
			key1 = (key1 + (key0 & 0xff)) * 134775813 + 1;
			key2 = UtilityStream.UpdateCrc(key2, (byte)(key1 >> 24));
		}

		private byte StreamByte()
		{
			uint temp = (key2 | 2) & 0xffff;
			return (byte)((temp * (temp ^ 1)) >> 8);
		}

		public byte Encrypt(byte plain)
		{
			byte cipher = (byte)(plain ^ StreamByte());
			Update(plain);
			return cipher;
		}

		public byte Decrypt(byte cipher)
		{
			byte plain = (byte)(cipher ^ StreamByte());
			Update(plain);
			return plain;
		}
	}

	/// <summary>
	/// Encrypts with the standard zip encryption what is written to it; the 12-byte encryption
	/// header, whose last byte is the high byte of the CRC, is written first.
	/// </summary>
	internal class ZipEncryptingStream : ForwardOnlyStream
	{
		private Stream inner;
		private ZipCryptoKeys keys;

		public ZipEncryptingStream(Stream inner, string password, long crc)
		{
			this.inner = inner;
			keys = new ZipCryptoKeys(password);
			byte[] header = new byte[ZipConstants.TraditionalEncryptionHeaderSize];
			using (RandomNumberGenerator random = RandomNumberGenerator.Create()) random.GetBytes(header);
			header[header.Length - 1] = (byte)(crc >> 24);
			Write(header, 0, header.Length);
		}

		public override void Write(byte[] buffer, int offset, int count)
		{
			byte[] cipher = new byte[count];
			for (int i = 0; i < count; i++) cipher[i] = keys.Encrypt(buffer[offset + i]);
			inner.Write(cipher, 0, count);
		}

		public override void Flush() { inner.Flush(); }
		public override bool CanRead { get { return false; } }
		public override bool CanWrite { get { return true; } }
	}

	/// <summary>
	/// Decrypts the standard zip encryption, either what is written to it (into the inner stream)
	/// or what is read through it. A wrong password shows in the last header byte, which must equal
	/// the check byte the caller hands: the high byte of the CRC, or of the DOS modification time
	/// where bit 3 of the flag is set (the zip tool's way): it is refused with InvalidPassword.
	/// </summary>
	internal class ZipDecryptingStream : ForwardOnlyStream
	{
		private Stream inner;
		private ZipCryptoKeys keys;
		private byte check;
		private int headerLeft = ZipConstants.TraditionalEncryptionHeaderSize;

		public ZipDecryptingStream(Stream inner, string password, byte check)
		{
			this.inner = inner;
			keys = new ZipCryptoKeys(password);
			this.check = check;
		}

		// Takes the header bytes at the start of buffer; returns how many it took.
		private int TakeHeader(byte[] buffer, int offset, int count)
		{
			int taken = 0;
			while (headerLeft > 0 && taken < count)
			{
				byte plain = keys.Decrypt(buffer[offset + taken++]);
				if (--headerLeft == 0 && plain != check) throw new ZipException(ErrorCode.InvalidPassword);
			}
			return taken;
		}

		public override void Write(byte[] buffer, int offset, int count)
		{
			int taken = TakeHeader(buffer, offset, count);
			byte[] plain = new byte[count - taken];
			for (int i = 0; i < plain.Length; i++) plain[i] = keys.Decrypt(buffer[offset + taken + i]);
			if (plain.Length > 0) inner.Write(plain, 0, plain.Length);
		}

		public override int Read(byte[] buffer, int offset, int count)
		{
			if (headerLeft > 0)
			{
				byte[] header = new byte[headerLeft];
				int got = 0;
				while (got < header.Length)
				{
					int n = inner.Read(header, got, header.Length - got);
					if (n <= 0) return 0;
					got += n;
				}
				TakeHeader(header, 0, header.Length);
			}
			int read = inner.Read(buffer, offset, count);
			for (int i = offset; i < offset + read; i++) buffer[i] = keys.Decrypt(buffer[i]);
			return read;
		}

		public override void Flush() { inner.Flush(); }
		public override bool CanRead { get { return inner != null && inner.CanRead; } }
		public override bool CanWrite { get { return inner != null && inner.CanWrite; } }

		protected override void Dispose(bool disposing)
		{
			if (disposing && inner != null) inner.Close();
			inner = null;
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// The keys of WinZip AES encryption (AE-2): PBKDF2-HMAC-SHA1 over the password and salt gives
	/// the AES key, the HMAC-SHA1 key and a 2-byte password verifier; the data is AES in counter mode
	/// (little-endian counter from 1), and the first 10 bytes of the HMAC of the encrypted data
	/// follow it as the authentication code.
	/// </summary>
	internal class AesCtrTransform : IDisposable
	{
		internal const int MacLength = 10;

		private ICryptoTransform aes;
		private HMACSHA1 mac;
		private byte[] counter = new byte[16];
		private byte[] keyStream = new byte[16];
		private int keyStreamUsed = 16;
		private byte[] verifier;

		public AesCtrTransform(string password, byte[] salt, int keyLength)
		{
			byte[] derived;
			using (Rfc2898DeriveBytes kdf = new Rfc2898DeriveBytes(Encoding.UTF8.GetBytes(password ?? ""), salt, 1000))
			{
				derived = kdf.GetBytes(keyLength * 2 + 2);
			}
			byte[] aesKey = new byte[keyLength];
			byte[] macKey = new byte[keyLength];
			verifier = new byte[2];
			Buffer.BlockCopy(derived, 0, aesKey, 0, keyLength);
			Buffer.BlockCopy(derived, keyLength, macKey, 0, keyLength);
			Buffer.BlockCopy(derived, keyLength * 2, verifier, 0, 2);
			using (Aes algorithm = Aes.Create())
			{
				algorithm.Mode = CipherMode.ECB;
				algorithm.Padding = PaddingMode.None;
				aes = algorithm.CreateEncryptor(aesKey, null);
			}
			mac = new HMACSHA1(macKey);
		}

		public static int KeyLength(Encryption encryption)
		{
			return encryption == Encryption.Aes128Bit ? ZipConstants.AesKeyLength128 : (encryption == Encryption.Aes192Bit ? 24 : 32);
		}

		public byte[] Verifier { get { return verifier; } }

		// XORs the key stream over the bytes; the HMAC covers the encrypted form.
		public void Transform(byte[] buffer, int offset, int count, bool encrypt)
		{
			if (!encrypt) mac.TransformBlock(buffer, offset, count, null, 0);
			for (int i = offset; i < offset + count; i++)
			{
				if (keyStreamUsed == 16)
				{
					for (int j = 0; j < 16 && ++counter[j] == 0; j++)
					{
					}
					aes.TransformBlock(counter, 0, 16, keyStream, 0);
					keyStreamUsed = 0;
				}
				buffer[i] ^= keyStream[keyStreamUsed++];
			}
			if (encrypt) mac.TransformBlock(buffer, offset, count, null, 0);
		}

		public byte[] AuthenticationCode()
		{
			mac.TransformFinalBlock(new byte[0], 0, 0);
			byte[] code = new byte[MacLength];
			Buffer.BlockCopy(mac.Hash, 0, code, 0, MacLength);
			return code;
		}

		public void Dispose()
		{
			aes.Dispose();
			mac.Dispose();
		}
	}

	/// <summary>
	/// Encrypts with WinZip AES what is written to it: salt and verifier first, the authentication
	/// code when flushed.
	/// </summary>
	internal class AesEncryptingStream : ForwardOnlyStream
	{
		private Stream inner;
		private AesCtrTransform transform;

		public AesEncryptingStream(Stream inner, Encryption encryption, string password)
		{
			this.inner = inner;
			int keyLength = AesCtrTransform.KeyLength(encryption);
			byte[] salt = new byte[keyLength / 2];
			using (RandomNumberGenerator random = RandomNumberGenerator.Create()) random.GetBytes(salt);
			transform = new AesCtrTransform(password, salt, keyLength);
			inner.Write(salt, 0, salt.Length);
			inner.Write(transform.Verifier, 0, 2);
		}

		public override void Write(byte[] buffer, int offset, int count)
		{
			byte[] data = new byte[count];
			Buffer.BlockCopy(buffer, offset, data, 0, count);
			transform.Transform(data, 0, count, true);
			inner.Write(data, 0, count);
		}

		public override void Flush()
		{
			if (transform != null)
			{
				byte[] code = transform.AuthenticationCode();
				inner.Write(code, 0, code.Length);
				transform.Dispose();
				transform = null;
			}
			inner.Flush();
		}

		public override bool CanRead { get { return false; } }
		public override bool CanWrite { get { return true; } }
	}

	/// <summary>
	/// Decrypts WinZip AES, either what is written to it (into the inner stream) or what is read
	/// through it. The last 10 bytes are the authentication code, so they are held back until the
	/// end. A wrong password is refused with InvalidPassword, altered data with CorruptData.
	/// </summary>
	internal class AesDecryptingStream : ForwardOnlyStream
	{
		private Stream inner;
		private string password;
		private int keyLength;
		private AesCtrTransform transform;
		private byte[] header;
		private int headerFill;
		private byte[] held = new byte[0];
		private bool verified;

		public AesDecryptingStream(Stream inner, Encryption encryption, string password)
		{
			this.inner = inner;
			this.password = password;
			keyLength = AesCtrTransform.KeyLength(encryption);
			header = new byte[keyLength / 2 + 2];
		}

		// Takes salt and verifier bytes from the start of buffer; returns how many it took.
		private int TakeHeader(byte[] buffer, int offset, int count)
		{
			int taken = Math.Min(count, header.Length - headerFill);
			Buffer.BlockCopy(buffer, offset, header, headerFill, taken);
			headerFill += taken;
			if (transform == null && headerFill == header.Length)
			{
				byte[] salt = new byte[keyLength / 2];
				Buffer.BlockCopy(header, 0, salt, 0, salt.Length);
				transform = new AesCtrTransform(password, salt, keyLength);
				if (transform.Verifier[0] != header[salt.Length] || transform.Verifier[1] != header[salt.Length + 1])
					throw new ZipException(ErrorCode.InvalidPassword);
			}
			return taken;
		}

		// Appends data to the held bytes and returns the decrypted part that is surely no
		// authentication code.
		private byte[] Release(byte[] buffer, int offset, int count)
		{
			byte[] all = new byte[held.Length + count];
			Buffer.BlockCopy(held, 0, all, 0, held.Length);
			Buffer.BlockCopy(buffer, offset, all, held.Length, count);
			int release = Math.Max(0, all.Length - AesCtrTransform.MacLength);
			byte[] data = new byte[release];
			Buffer.BlockCopy(all, 0, data, 0, release);
			held = new byte[all.Length - release];
			Buffer.BlockCopy(all, release, held, 0, held.Length);
			transform.Transform(data, 0, data.Length, false);
			return data;
		}

		private void Verify()
		{
			if (verified || transform == null) return;
			verified = true;
			byte[] code = transform.AuthenticationCode();
			bool same = held.Length == code.Length;
			for (int i = 0; same && i < code.Length; i++) same = code[i] == held[i];
			if (!same) throw new ZipException(ErrorCode.CorruptData);
		}

		public override void Write(byte[] buffer, int offset, int count)
		{
			int taken = TakeHeader(buffer, offset, count);
			if (count - taken <= 0) return;
			byte[] data = Release(buffer, offset + taken, count - taken);
			if (data.Length > 0) inner.Write(data, 0, data.Length);
		}

		public override int Read(byte[] buffer, int offset, int count)
		{
			byte[] chunk = new byte[Math.Max(count, 16)];
			while (transform == null)
			{
				int n = inner.Read(chunk, 0, header.Length - headerFill);
				if (n <= 0) return 0;
				TakeHeader(chunk, 0, n);
			}
			while (true)
			{
				int n = inner.Read(chunk, 0, count);
				if (n <= 0)
				{
					Verify();
					return 0;
				}
				byte[] data = Release(chunk, 0, n);
				if (data.Length > 0)
				{
					Buffer.BlockCopy(data, 0, buffer, offset, data.Length);
					return data.Length;
				}
			}
		}

		public override void Flush()
		{
			// The inner stream is finished first, so that an inflater behind it is not left waiting.
			inner.Flush();
			if (headerFill > 0) Verify();
		}

		public override bool CanRead { get { return inner != null && inner.CanRead; } }
		public override bool CanWrite { get { return inner != null && inner.CanWrite; } }

		protected override void Dispose(bool disposing)
		{
			if (disposing && inner != null) inner.Close();
			inner = null;
			base.Dispose(disposing);
		}
	}
}
