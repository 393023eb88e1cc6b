/*
 * Splits a card's response bytes into the data and the two-byte status word, which IsSuccessful
 * compares with 9000.
 */
using System;

namespace Valvatec.SmartanalysisD.UploadClient.GarnoVan
{
	/// <summary>
	/// A response APDU: the data, then the status word SW1 SW2 (9000 = success).
	/// </summary>
	public class APDUResponse
	{
		private readonly byte[] mData;
		private readonly ushort mStatus;

		public APDUResponse(byte[] baResponse)
		{
			// A response shorter than 2 bytes gives no data and status 0, so IsSuccessful is
			// false.
			int dataLength = baResponse.Length >= 2 ? baResponse.Length - 2 : 0;
			mData = new byte[dataLength];
			Array.Copy(baResponse, mData, dataLength);
			if (baResponse.Length >= 2)
			{
				// Example: a response ending in 90 00 gives 0x9000.
				mStatus = (ushort)((baResponse[dataLength] << 8) | baResponse[dataLength + 1]);
			}
		}

		public byte[] Data
		{
			get { return mData; }
		}

		public ushort Status
		{
			get { return mStatus; }
		}

		public bool IsSuccessful
		{
			get { return mStatus == 0x9000; }
		}

		public override string ToString()
		{
			return APDUCommand.ToHex(mData) + " SW=" + mStatus.ToString("X4");
		}
	}
}
