namespace Valnenix.digiDevice.Properties
{
	/// <summary>
	/// The library's texts (Resources.resx).
	/// </summary>
	internal static class Resources
	{
		private static global::System.Resources.ResourceManager resourceManager;

		internal static global::System.Resources.ResourceManager ResourceManager
		{
			get
			{
				if (resourceManager == null)
					resourceManager = new global::System.Resources.ResourceManager("Valnenix.digiDevice.Properties.Resources", typeof(Resources).Assembly);
				return resourceManager;
			}
		}

		internal static global::System.Globalization.CultureInfo Culture { get; set; }

		internal static string CardReadNotSupported { get { return ResourceManager.GetString("CardReadNotSupported", Culture); } }
		internal static string CardReading { get { return ResourceManager.GetString("CardReading", Culture); } }
		internal static string CardReadingCard { get { return ResourceManager.GetString("CardReadingCard", Culture); } }
		internal static string CardReadingCardName { get { return ResourceManager.GetString("CardReadingCardName", Culture); } }
		internal static string CardTypeCompanyCard { get { return ResourceManager.GetString("CardTypeCompanyCard", Culture); } }
		internal static string CardTypeControlCard { get { return ResourceManager.GetString("CardTypeControlCard", Culture); } }
		internal static string CardTypeDriverCard { get { return ResourceManager.GetString("CardTypeDriverCard", Culture); } }
		internal static string CardTypeWorkshopCard { get { return ResourceManager.GetString("CardTypeWorkshopCard", Culture); } }
		internal static string CardWriteNotSupported { get { return ResourceManager.GetString("CardWriteNotSupported", Culture); } }
		internal static string DownloadFailed { get { return ResourceManager.GetString("DownloadFailed", Culture); } }
		internal static string DownloadStartFailed { get { return ResourceManager.GetString("DownloadStartFailed", Culture); } }
		internal static string FirmwareFileDeviceMismatch { get { return ResourceManager.GetString("FirmwareFileDeviceMismatch", Culture); } }
		internal static string FirmwareFileNotRecognised { get { return ResourceManager.GetString("FirmwareFileNotRecognised", Culture); } }
		internal static string NotTachographCard { get { return ResourceManager.GetString("NotTachographCard", Culture); } }
	}
}
