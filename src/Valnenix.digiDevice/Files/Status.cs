/*
 * Flag bits on a stored file. ReadOnly shares Archived's 0x10 bit, so a test for either one is a
 * test for both.
 */
using System;

namespace Valnenix.digiDevice.Files
{
	[Flags]
	public enum Status
	{
		Archived = 0x10,
		RemoteArchived = 0x20,
		Analysed = 0x80,
		Hidden = 0x40,
		ReadOnly = Archived
	}
}
