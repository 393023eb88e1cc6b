// Stand-in for Microsoft.Practices.SmartClient.ConnectionMonitor: the strategy that tells whether an address answers.
namespace Microsoft.Practices.SmartClient.ConnectionMonitor
{
    public interface INetworkStatusStrategy
    {
        bool IsAlive(string hostnameOrAddress);
    }
}
