using System;

namespace Valvatec.Core.Shared
{
	/// <summary>
	/// Proxy credentials that can be kept with the user's settings. The program only holds one;
	/// it has no members of its own yet.
	/// </summary>
	[Serializable]
	public class SerializableCredentialCache
	{
	}
}
