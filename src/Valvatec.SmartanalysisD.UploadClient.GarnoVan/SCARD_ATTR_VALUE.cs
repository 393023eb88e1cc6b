namespace Valvatec.SmartanalysisD.UploadClient.GarnoVan
{
	/// <summary>
	/// Reader attribute identifiers for <see cref="ICard.GetAttribute"/> (winscard.h values).
	/// </summary>
	public enum SCARD_ATTR_VALUE : uint
	{
		ATR_STRING = 0x00090303
	}
}
