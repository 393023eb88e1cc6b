using System;
using System.Reflection;
using System.ServiceModel;
using Microsoft.Practices.SmartClient.DisconnectedAgent;

namespace Valvatec.SmartClient.DisconnectedAgent
{
	internal interface IRequestProxyFactory
	{
		object CallOnlineProxy(Request request, IProxyAttributes proxyAttributes);
	}

	/// <summary>
	/// Builds the request's online proxy (a WCF client of TChannel) from the configuration, gives it
	/// the credentials of the proxy attributes and calls the request's method on it.
	/// </summary>
	public class ExtendedWCFProxyFactory<TChannel> : IRequestProxyFactory where TChannel : class
	{
		public object CallOnlineProxy(Request request, IProxyAttributes proxyAttributes)
		{
			// An empty endpoint means the client's default endpoint in the configuration file.
			ClientBase<TChannel> proxy = (ClientBase<TChannel>)(String.IsNullOrEmpty(request.Endpoint)
				? Activator.CreateInstance(request.OnlineProxyType)
				: Activator.CreateInstance(request.OnlineProxyType, request.Endpoint));

			ExtendedProxyAttributes attributes = proxyAttributes as ExtendedProxyAttributes;
			if (attributes != null)
			{
				proxy.ClientCredentials.UserName.UserName = attributes.EnpointCredentialsUsername;
				proxy.ClientCredentials.UserName.Password = attributes.EnpointCredentialsPassword;
			}

			MethodInfo method = request.OnlineProxyType.GetMethod(request.MethodName, Array.ConvertAll(request.CallParameters, p => p.GetType()));
			try
			{
				object result = method.Invoke(proxy, request.CallParameters);
				proxy.Close();
				return result;
			}
			catch (TargetInvocationException ex)
			{
				proxy.Abort();
				throw ex.InnerException;
			}
		}
	}
}
