/*
 * Holds the header, data and optional Le of a smart card command and writes them out as a
 * short-form APDU byte array; ToString gives the same bytes as upper-case hex.
 */
using System;
using System.Text;

namespace Valvatec.SmartanalysisD.UploadClient.GarnoVan
{
	/// <summary>
	/// A command APDU: header CLA INS P1 P2, then Lc and the data when there is data, then Le when
	/// a response length is given.
	/// </summary>
	public class APDUCommand
	{
		private readonly byte mCla;
		private readonly byte mIns;
		private readonly byte mP1;
		private readonly byte mP2;
		private readonly byte[] mData;
		/// <summary>
		/// Tells "no Le" apart from Le = 0, which in a short APDU asks for up to 256 bytes.
		/// </summary>
		private readonly bool mHasLe;
		private readonly byte mLe;

		public APDUCommand(byte bCla, byte bIns, byte bP1, byte bP2, byte[] baData)
		{
			mCla = bCla;
			mIns = bIns;
			mP1 = bP1;
			mP2 = bP2;
			mData = baData;
		}

		public APDUCommand(byte bCla, byte bIns, byte bP1, byte bP2, byte[] baData, byte bLe)
			: this(bCla, bIns, bP1, bP2, baData)
		{
			mHasLe = true;
			mLe = bLe;
		}

		public byte[] ToArray()
		{
			int dataLength = mData == null ? 0 : mData.Length;
			// Example: 3 data bytes with Le give 4 + (3 + 1) + 1 = 9 bytes; with no data and no Le
			// only the 4 header bytes remain.
			byte[] apdu = new byte[4 + (dataLength > 0 ? dataLength + 1 : 0) + (mHasLe ? 1 : 0)];
			apdu[0] = mCla;
			apdu[1] = mIns;
			apdu[2] = mP1;
			apdu[3] = mP2;
			if (dataLength > 0)
			{
				// Lc takes a single byte, as in the short form.
				apdu[4] = (byte)dataLength;
				Array.Copy(mData, 0, apdu, 5, dataLength);
			}
			if (mHasLe)
			{
				// Le is always the last byte, after Lc and the data when they are present.
				apdu[apdu.Length - 1] = mLe;
			}
			return apdu;
		}

		public override string ToString()
		{
			return ToHex(ToArray());
		}

		internal static string ToHex(byte[] bytes)
		{
			StringBuilder sb = new StringBuilder();
			foreach (byte b in bytes)
			{
				// Two upper-case hex digits per byte, with no separators.
				sb.Append(b.ToString("X2"));
			}
			return sb.ToString();
		}
	}
}
