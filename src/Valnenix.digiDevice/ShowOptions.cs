/*
 * Byte flags for showing optional download parts; the bits combine.
 */
using System;

namespace Valnenix.digiDevice
{
	[Flags]
	public enum ShowOptions : byte
	{
		ShowTREP06 = 0x01,
		ShowVDOAdditional = 0x02
	}
}
