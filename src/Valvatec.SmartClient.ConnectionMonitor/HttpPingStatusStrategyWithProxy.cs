using System;
using System.Net;
using Microsoft.Practices.SmartClient.ConnectionMonitor;
using System.Windows.Forms;


namespace Valvatec.SmartClient.ConnectionMonitor
{
    /// <summary>
    /// Network status strategy that probes an address over HTTP, retrying with longer timeouts and
    /// prompting for proxy credentials when the proxy asks for a login.
    /// </summary>
    public class HttpPingStatusStrategyWithProxy : INetworkStatusStrategy
    {
        #region Public INetworkState Members

        ///<summary>
        /// Checks the specified host name or address to determine if it available.
        ///</summary>
        /// <remarks>
        /// <para>
        /// Even if a response is recieved, this method only indicates that the <paramref name="hostnameOrAddress"/> is online if
        /// the method is able to connect to the address "normally."
        /// </para>
        /// <para>
        /// Conditions that result in a <b>false</b> return value:
        /// <list type="bullet">
        ///     <item>
        ///     <term><see cref="WebExceptionStatus.NameResolutionFailure"/></term>
        ///     <description>
        ///     <para>
        ///     This is the most common cause of a false return value ... means that the host name specifed in the <paramref name="hostnameOrAddress"/>
        ///     could not be resolved in DNS.
        ///     </para>
        ///     <para>
        ///     Scenarios: Specifed host name 
        ///     <list type="">
        ///         <item><term>May not exist.</term></item>
        ///         <item><term>May exist, but it didn't resolve due to a regular DNS name resoulution problem.</term></item>
        ///         <item><term>May exist, but the DNS servers that the client is configured to use do not have a host record for the specified host name.</term></item>
        ///     </list>
        ///     </para>
        ///     </description>
        ///     </item>
        ///     <item>
        ///     <term><see cref="WebRequest.GetResponse()"/> raised a <see cref="WebExceptionStatus.ConnectFailure"/> exception</term>
        ///     <description>
        ///     Client can't connect to the web server using whatever port is associated with <see cref="WebRequest.RequestUri"/>
        ///     </description>
        ///     </item>
        ///     <item>
        ///     <term>Anything that results in an HTTP 400 ("Bad Request") response</term>
        ///     <description>
        ///     The request was rejected as malformed.
        ///     </description>
        ///     </item>
        ///     <item>
        ///     <term>Anything that results in an HTTP 407, 502, 503 or 504 response</term>
        ///     <description>
        ///     Proxy is not authenticated or not responding, gateway or web server issues, etc. Basically anything that reflects 
        ///     poor health of the "link chain" end-to-end from the client to the host that is desired to be accessd.
        ///     </description>
        ///     </item>
        /// </list>
        ///</para>
        /// <para>
        /// Conditions that result in a <b>true</b> return value:
        /// <list type="">
        ///     <item>
        ///     <term>Anything that results in an HTTP 1xx-3xx response</term>
        ///     <description>
        ///     Indeterminate status, assumes that everything is fine. 
        ///     </description>
        ///     </item>
        ///     <item>
        ///     <term>HTTP 200-299</term>
        ///     <description>
        ///     All good.  
        ///     </description>
        ///     </item>       
        /// </list>
        /// </para>
        /// <para>
        /// Some notes on possible causes:
        /// <list type="bullet">
        /// <item>
        /// By default, this method is timing out at five seconds to recieve a resaonable web response.  Web sites that must
        /// retrieve data from a database or that involve a lot of complicated backdoor processing (like http://whois.sc/) could 
        /// take a longer time and result in a false "network is down" condition.
        /// </item>
        /// <item>
        /// Secured network environments (e.g., SharePoint web application) can also cause false "network is down" conditions because 
        /// the user may not have the local authentication/authorization to the remote host or the authentication id that is in the 
        /// requesting process may not represent the user's authentication (e.g., when running in a debugger, IIS ASPNET is the account
        /// used by the network state object requesting the web response.)
        /// </item>
        /// <item>
        /// Broken links can result from content being moved and a website not updating the internal/managed content with a redirect.
        /// </item>
        /// </list>
        /// </para>
        /// </remarks>
        ///<param name="hostnameOrAddress">A server in fully qualified host name pr URL format for which the HTTP status is being checked.</param>
        ///<returns>True if the specified address or host is reachable; otherwise, false.</returns>
        public bool IsAlive(string hostnameOrAddress)
        {
            bool retval = false;
            int MaxRetryAttempts = 3; //... the number of times that the URL will be re-tried.

            bool customTimeOut = false; //... true when extensions to Tim Out had to be customized based on a person's QoS

            int i = 0;

            // i starts at 0 and the bound is inclusive, so up to four requests are made (attempts
            // 0 to 3). i advances after every attempt, and the loop stops as soon as retval turns
            // true.
            while (i <= MaxRetryAttempts && retval == false)
            {
                try
                {
                    // A plain host name without a scheme is treated as an http address.
                    HttpWebRequest req = (HttpWebRequest)WebRequest.Create(new UriBuilder(hostnameOrAddress).Uri);

                    req.Timeout = 5000; //... 5 seconds

                    if ((customTimeOut)) //... when a really slow connection is being used, the website link response test has to be more liberal
                    {
                        // The timeout grows with the failed-attempt count: 10000 ms after one
                        // failure, then 20000 ms, then 30000 ms. The multiplier is never below 1.
                        req.Timeout = (10000 * (i <= 0 ? 1 : i)); //... 10 seconds times the retry count.
                    }

                    // The using block disposes the response so its connection is released before
                    // any further probe.
                    using (HttpWebResponse response = (HttpWebResponse)req.GetResponse())
                    {
                        retval = DoesResponseStatusCodeIndicateOnlineStatus(response);
                    }
                    i++;
                }
                catch (System.Net.WebException wex)
                {
                    // Only a message mentioning a timeout switches the next attempt to the longer
                    // timeout. Any other failure puts it back to 5 seconds.
                    customTimeOut = wex.Message.ToLower().IndexOf("timed out") >= 0;

                    // A proxy login is detected from the exception text. The dialog is modal and
                    // blocks this call until the user closes it.
                    if (wex.Message.ToLower().IndexOf("authentication required") >= 0)
                    {

                        GetNetworkCredentialsForm CredsForm;
                        bool WebProxyCredentialsNeedDomain = false;

                        // When the setting has no value, the prompt leaves out the domain.
                        if (Valvatec.SmartClient.ConnectionMonitor.Properties.Settings.Default["webProxyCredentialsNeedDomain"] != null)
                        {
                            WebProxyCredentialsNeedDomain = (bool)Valvatec.SmartClient.ConnectionMonitor.Properties.Settings.Default["webProxyCredentialsNeedDomain"];
                        }

                        CredsForm = new GetNetworkCredentialsForm(WebProxyCredentialsNeedDomain);

                        if ((CredsForm.ShowDialog() == DialogResult.OK))
                        {
                            // The credentials go on the process-wide default proxy, so the next
                            // retry and other requests through that proxy send them. Cancelling
                            // leaves the proxy unchanged.
                            System.Net.WebRequest.DefaultWebProxy.Credentials = CredsForm.NewCredentials; //... set the credentials to the proxies
                        }
                    }
                    i++;
                    // The exception's status decides the result. A status counted as online ends
                    // the loop without another request.
                    retval = DoesWebExceptionStatusIndicateOnlineStatus(wex);
                    if (wex.Response != null)
                    {
                        wex.Response.Close();
                    }
                }
            }
            return retval;
        }

        #endregion

        #region Internal Helper Functions

        /// <summary>
        /// Maps a failed request to online or offline. Protocol errors defer to the HTTP status
        /// code. The listed transport failures and any unlisted status count as offline, and the
        /// second group counts as online.
        /// </summary>
        private static bool DoesWebExceptionStatusIndicateOnlineStatus(WebException wex)
        {
            bool retval;
            switch (wex.Status)
            {
                case WebExceptionStatus.ProtocolError:

                    // This yields true for any protocol error whose code is not 400, 407, 502, 503
                    // or 504, so a 404 or 500, for example, counts as reachable.
                    retval = DoesResponseStatusCodeExplicitlyIndicateOfflineStatus((wex.Response as HttpWebResponse));
                    break;
                case WebExceptionStatus.NameResolutionFailure:
                case WebExceptionStatus.ConnectFailure:
                case WebExceptionStatus.RequestProhibitedByProxy:
                default:
                    retval = false;
                    break;
                case WebExceptionStatus.Success:
                case WebExceptionStatus.PipelineFailure:
                case WebExceptionStatus.TrustFailure:
                case WebExceptionStatus.ServerProtocolViolation:
                case WebExceptionStatus.KeepAliveFailure:
                case WebExceptionStatus.Pending:
                case WebExceptionStatus.MessageLengthLimitExceeded:
                case WebExceptionStatus.CacheEntryNotFound:
                case WebExceptionStatus.RequestProhibitedByCachePolicy:
                    retval = true;
                    break;
            }
            return retval;
        }

        /// <summary>
        /// Returns false for the five codes below and true for every other code.
        /// </summary>
        private static bool DoesResponseStatusCodeExplicitlyIndicateOfflineStatus(HttpWebResponse response)
        {
            bool retval;
            switch (response.StatusCode)
            {
                case HttpStatusCode.BadRequest: /*400*/
                case HttpStatusCode.ProxyAuthenticationRequired: /*407*/
                case HttpStatusCode.BadGateway: /*502*/
                case HttpStatusCode.ServiceUnavailable: /*503*/
                case HttpStatusCode.GatewayTimeout: /*504*/
                    retval = false;
                    break;
                default:
                    retval = true;
                    break;
            }
            return retval;
        }

        /// <summary>
        /// Used for responses that arrived without an exception. Only the listed codes count as
        /// online, and any other code returns false.
        /// </summary>
        private static bool DoesResponseStatusCodeIndicateOnlineStatus(HttpWebResponse response)
        {
            bool retval;
            switch (response.StatusCode)
            {
                case HttpStatusCode.Continue:
                case HttpStatusCode.OK:
                case HttpStatusCode.Created:
                case HttpStatusCode.Accepted:
                case HttpStatusCode.NoContent:
                case HttpStatusCode.ResetContent:
                case HttpStatusCode.PartialContent:
                case HttpStatusCode.MultipleChoices:
                case HttpStatusCode.Found:
                case HttpStatusCode.SeeOther:
                case HttpStatusCode.NotModified:
                case HttpStatusCode.TemporaryRedirect:
                case HttpStatusCode.Unauthorized:
                case HttpStatusCode.Forbidden:
                case HttpStatusCode.MethodNotAllowed:
                case HttpStatusCode.LengthRequired:
                    retval = true;
                    break;
                default:
                    retval = false;
                    break;
            }
            return retval;
        }
        #endregion
    }
}
