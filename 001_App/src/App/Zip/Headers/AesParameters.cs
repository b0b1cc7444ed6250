/*
 * Holds the AES extra-field values, key, password verifier and authentication code for one ZIP
 * entry. The strength constructor sizes the key and fills header defaults, while the parameterless
 * one leaves the key null and header numbers zero.
 */
namespace  App.Zip.Headers
{
	internal class  AesParameters
	{
		internal int AesHeaderId;
		internal int AesDataSize;
		internal int VendorVersion;
		internal byte[] VendorId;
		internal int AesStrength;
		internal int ActualCompressionMethod;
		internal byte[] KeyBuffer;
		internal byte[] PasswordVerifier;
		internal byte[] AuthenticationCode;

        internal AesParameters()
        {
            InitializeBuffers();
        }

		internal AesParameters(int strength)
		{
            InitializeBuffers();
			// Strength 1 gives 8 bytes, 2 gives 12, and any other value, including 0 or 3, gives
			// 16.
			this.KeyBuffer = new byte[strength == 1 ? 8 : (strength == 2 ? 12 : 16)];
			SetDefaults();
		}

		private void InitializeBuffers()
		{
			this.PasswordVerifier = new byte[2];
			this.AuthenticationCode = new byte[Briderix.CalriTo.Zip.AesCtrTransform.MacLength];
			this.VendorId = new byte[2];
		}

		private void SetDefaults()
		{
			this.AesHeaderId = ZipConstants.AesExtraHeaderId;
			this.AesDataSize = ZipConstants.AesDataSize;
			this.VendorVersion = ZipConstants.SupportedVersionTwo;
			this.VendorId = ZipConstants.AesVendorId;
		}
	}
}
