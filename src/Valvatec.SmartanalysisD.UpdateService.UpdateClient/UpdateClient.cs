using System;
using System.ComponentModel;
using System.Configuration;
using System.Drawing;
using System.Net;
using System.Threading;
using System.Windows.Forms;
using System.Xml;

namespace Valvatec.SmartanalysisD.UpdateService.UpdateClient
{
	public delegate void UpdateClientEventHandler(object pSender);

	public delegate void CheckUpdateEventHandler(object pSender, CheckUpdateEventArgs pCheckUpdateEventArgs);

	/// <summary>
	/// The latest release of a product as the update service describes it.
	/// </summary>
	public class UpdateInfos
	{
		public string UpdateVersion { get; set; }

		public string URL { get; set; }

		/// <summary>Days until the user is reminded again; 0 or less marks an important update. Kept as sent.</summary>
		public string RemindInDays { get; set; }
	}

	public class CheckUpdateEventArgs : EventArgs
	{
		public CheckUpdateEventArgs(UpdateInfos pUpdateInfos)
		{
			UpdateInfos = pUpdateInfos;
		}

		public UpdateInfos UpdateInfos { get; private set; }
	}

	/// <summary>
	/// Asks the update service (appSettings key <c>UpdateServiceUrl</c>) for the latest release of
	/// <see cref="Product"/> and compares it with <see cref="Version"/>; a newer release raises
	/// UpdateFoundEvent, none NoUpdateFoundEvent, a failed request WebErrorEvent. Popup shows the
	/// notice built from the title, content and image set here.
	/// </summary>
	public class UpdateClient : Component
	{
		public const string UrlSettingName = "UpdateServiceUrl";

		private UpdatePopup mPopup;

		public UpdateClient()
		{
			UpdateInfos = new UpdateInfos();
			Size = new Size(400, 100);
			ShowDelay = 10000;
			ImageSize = new Size(48, 48);
			BodyColor = Color.White;
			ContentColor = SystemColors.GradientActiveCaption;
			HeaderColor = SystemColors.ActiveCaption;
		}

		public event EventHandler Click;

		public event EventHandler Close;

		public event UpdateClientEventHandler NoUpdateFoundEvent;

		public event CheckUpdateEventHandler UpdateFoundEvent;

		public event UpdateClientEventHandler WebErrorEvent;

		public string Company { get; set; }

		public string Product { get; set; }

		public string Version { get; set; }

		/// <summary>The last answer of the update service.</summary>
		public UpdateInfos UpdateInfos { get; private set; }

		public Form Owner { get; set; }

		public string TitleText { get; set; }

		public Font TitleFont { get; set; }

		public string ContentText { get; set; }

		public Font ContentFont { get; set; }

		public Color HeaderColor { get; set; }

		public Color BodyColor { get; set; }

		public Color ContentColor { get; set; }

		public Image Image { get; set; }

		public Point ImagePosition { get; set; }

		public Size ImageSize { get; set; }

		public Size Size { get; set; }

		public Padding TextPadding { get; set; }

		public ContextMenuStrip OptionsMenu { get; set; }

		/// <summary>Milliseconds the popup stays open.</summary>
		public int ShowDelay { get; set; }

		/// <summary>
		/// Checks for a newer release. In the background when <paramref name="pInBackground"/> is True;
		/// the events are then raised on the owner form's thread.
		/// </summary>
		public void CheckUpdate(bool pInBackground)
		{
			if (pInBackground)
			{
				ThreadPool.QueueUserWorkItem(pState => DoCheckUpdate());
			}
			else
			{
				DoCheckUpdate();
			}
		}

		private void DoCheckUpdate()
		{
			UpdateInfos latest;
			try
			{
				latest = RequestLatest();
			}
			catch (WebException ex)
			{
				HttpWebResponse response = ex.Response as HttpWebResponse;
				if (response != null && response.StatusCode == HttpStatusCode.NotFound)
				{
					// The service knows no release of this product.
					Raise(() => NoUpdateFoundEvent?.Invoke(this));
				}
				else
				{
					Raise(() => WebErrorEvent?.Invoke(this));
				}
				return;
			}
			catch (XmlException)
			{
				Raise(() => WebErrorEvent?.Invoke(this));
				return;
			}

			System.Version current;
			System.Version offered;
			if (System.Version.TryParse(latest.UpdateVersion, out offered)
				&& (!System.Version.TryParse(Version, out current) || offered > current))
			{
				UpdateInfos = latest;
				Raise(() => UpdateFoundEvent?.Invoke(this, new CheckUpdateEventArgs(latest)));
			}
			else
			{
				Raise(() => NoUpdateFoundEvent?.Invoke(this));
			}
		}

		private UpdateInfos RequestLatest()
		{
			string address = ConfigurationManager.AppSettings[UrlSettingName];
			if (string.IsNullOrEmpty(address))
			{
				throw new WebException(UrlSettingName);
			}
			string query = string.Format("{0}?company={1}&product={2}&version={3}", address,
				Uri.EscapeDataString(Company ?? string.Empty), Uri.EscapeDataString(Product ?? string.Empty), Uri.EscapeDataString(Version ?? string.Empty));
			XmlDocument answer = new XmlDocument();
			using (WebClient client = new WebClient())
			{
				answer.LoadXml(client.DownloadString(query));
			}
			UpdateInfos infos = new UpdateInfos();
			infos.UpdateVersion = answer.DocumentElement.SelectSingleNode("UpdateVersion")?.InnerText;
			infos.URL = answer.DocumentElement.SelectSingleNode("URL")?.InnerText;
			infos.RemindInDays = answer.DocumentElement.SelectSingleNode("RemindInDays")?.InnerText;
			return infos;
		}

		private void Raise(MethodInvoker pRaise)
		{
			if (Owner != null && Owner.IsHandleCreated && Owner.InvokeRequired)
			{
				Owner.BeginInvoke(pRaise);
			}
			else
			{
				pRaise();
			}
		}

		/// <summary>Shows the notice near the bottom right of the screen for ShowDelay milliseconds.</summary>
		public void Popup()
		{
			if (mPopup != null && !mPopup.IsDisposed)
			{
				mPopup.Close();
			}
			mPopup = new UpdatePopup(this);
			mPopup.ContentClicked += (pSender, pArgs) => Click?.Invoke(this, EventArgs.Empty);
			mPopup.FormClosed += (pSender, pArgs) => Close?.Invoke(this, EventArgs.Empty);
			mPopup.Show();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && mPopup != null)
			{
				mPopup.Dispose();
			}
			base.Dispose(disposing);
		}
	}
}
