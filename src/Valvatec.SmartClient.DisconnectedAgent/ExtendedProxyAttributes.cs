namespace Valvatec.SmartClient.DisconnectedAgent
{
	/// <summary>
	/// The credentials the online proxy of a queued request presents to its endpoint.
	/// </summary>
	public class ExtendedProxyAttributes : IProxyAttributes
	{
		public string EnpointCredentialsUsername { get; set; }

		public string EnpointCredentialsPassword { get; set; }
	}
}
