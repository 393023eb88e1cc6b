using System;

namespace Valvatec.Core.Shared
{
	public static class Utilities
	{
		/// <summary>
		/// Copies pItemsToCopy items from pStartIndex of the source into a new array. A count of
		/// zero gives an empty array; a range outside the source throws
		/// ArgumentOutOfRangeException.
		/// </summary>
		public static byte[] ArrayCopyTo(byte[] pSourceArray, int pStartIndex, int pItemsToCopy)
		{
			if (pItemsToCopy == 0)
				return new byte[0];

			if (pStartIndex > pSourceArray.Length - 1)
				throw new ArgumentOutOfRangeException("pStartIndex", pStartIndex, "Parameter value out of range of the array");

			if ((pStartIndex + pItemsToCopy) > pSourceArray.Length)
				throw new ArgumentOutOfRangeException("pItemsToCopy", pItemsToCopy, "Parameter value out of range of the array");

			var returnArray = new byte[pItemsToCopy];
			Buffer.BlockCopy(pSourceArray, pStartIndex, returnArray, 0, pItemsToCopy);
			return returnArray;
		}
	}
}
