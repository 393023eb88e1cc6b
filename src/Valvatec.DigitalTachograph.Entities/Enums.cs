namespace Valvatec.DigitalTachograph.Entities
{
	/// <summary>
	/// Kind of a tachograph file. Smartcard is the same value as Card and OPTACSmartcard the same
	/// as ActivityDataCard, because one content check feeds callers that use either name.
	/// </summary>
	public enum TachoFileType
	{
		Unknown = 0,
		Card = 1,
		Smartcard = Card,
		ActivityDataCard = 2,
		OPTACSmartcard = ActivityDataCard,
		VehicleUnit = 3,
		OPTACVehicleUnit = 4,
		DownloadFile = 5,
		DriverCard = 6,
		CompanyCard = 7,
		WorkshopCard = 8,
		ControlCard = 9,
		Generation1Driver = 10,
		Generation1Company = 11,
		Generation1Workshop = 12,
		Generation1Control = 13,
		Generation1Manufacturing = 14
	}

	/// <summary>
	/// Progress of one file read. The card reader's Downloading, Done and Signing and the digivu
	/// reader's Reading are the names those readers use for the same three states.
	/// </summary>
	public enum FileReadState
	{
		ReadStart = 0,
		Downloading = ReadStart,
		ReadInProgress = 1,
		Done = ReadInProgress,
		Reading = ReadInProgress,
		ReadFinish = 2,
		Signing = ReadFinish
	}
}

namespace Valvatec.DigitalTachograph.Entities.Generation
{
	public enum GenerationEnum
	{
		NotInitialised = 0,
		GenerationOne = 1,
		GenerationTwo = 2
	}
}
