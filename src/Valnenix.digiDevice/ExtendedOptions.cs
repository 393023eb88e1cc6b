/*
 * Byte flags for download and behaviour options, which combine bitwise. DriverCard aliases the
 * 0x01 bit and Special aliases the 0x02 bit, so setting an alias sets that download bit as well.
 */
using System;

namespace Valnenix.digiDevice
{
	[Flags]
	public enum ExtendedOptions : byte
	{
		DownloadTREP06 = 0x01,
		DownloadVDOAdditional = 0x02,
		DownloadStandard = 0x04,
		InstantUpload = 0x10,
		SuppressAnalysis = 0x20,
		RequireConnection = 0x40,
		DisableCompanyCard = 0x80,
		DriverCard = DownloadTREP06,
		Special = DownloadVDOAdditional
	}
}
