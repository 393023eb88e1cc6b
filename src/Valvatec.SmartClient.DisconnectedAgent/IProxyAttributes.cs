namespace Valvatec.SmartClient.DisconnectedAgent
{
	/// <summary>
	/// What the request manager hands to the proxy factory when it builds the online proxy of a
	/// queued request.
	/// </summary>
	public interface IProxyAttributes
	{
	}
}
