using System.Configuration;
using Microsoft.Practices.SmartClient.ConnectionMonitor;

namespace Valvatec.SmartClient.DisconnectedAgent
{
	public static class ExtendedDatabaseRequestManagerInitializer
	{
		/// <summary>
		/// The connection string of the program's own database, which holds the queue.
		/// </summary>
		public const string ConnectionStringName = "DBENA";

		// One monitor serves every manager of the process.
		private static ConnectionMonitor _connectionMonitor;

		/// <summary>
		/// Opens the queue named databaseName in the program's database and returns a manager that
		/// dispatches it while the configured connection monitor reports the network as connected.
		/// </summary>
		public static ExtendedRequestManager Initialize(string databaseName, IProxyAttributes proxyAttributes)
		{
			// Read from the config file as saved: the program writes its database folder into it at
			// start, and Mono's ConfigurationManager.ConnectionStrings keeps the value it first read.
			string connectionString = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).ConnectionStrings.ConnectionStrings[ConnectionStringName].ConnectionString;
			if (_connectionMonitor == null)
			{
				_connectionMonitor = ConnectionMonitorFactory.CreateFromConfiguration();
			}
			return new ExtendedRequestManager(new ExtendedDatabaseRequestQueue(connectionString, databaseName), proxyAttributes, _connectionMonitor);
		}
	}
}
