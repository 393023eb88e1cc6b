/*
 * Feature identifiers numbered from 0 upward in declared order. The last member is an alias, so
 * DownloadDateRange has the same value, 17, as VUDownloadDateRange, and the two cannot be told
 * apart once converted to a number.
 */
namespace Valnenix.digiDevice
{
	public enum Feature
	{
		AutoArchive = 0,
		AutoDeleteMode,
		CurrentStatus,
		DeviceStatus,
		DownloadSpeed,
		FactoryReset,
		FirmwareUpgradeable,
		HasFileSystem,
		HasFastDeleteAll,
		LanguageUpgradeable,
		IsBatteryPowered,
		IsMultilingual,
		Modem,
		PowerSave,
		Printer,
		SpecialDownloadIncludeActivity,
		VUDownloadLog,
		VUDownloadDateRange,
		VUDownloadSinceLast,
		VUDownloadVULast,
		UsesTimeZone,
		UsesLocalTimeOffset,
		IsMassStorageDevice,
		UsesClockChip,
		UsesAutomaticWiFi,
		UsesWiFiAdaptor,
		UsesWiFiScan,
		ChooseServerType,
		PrepareForStoneridgeSmart2,
		DigitalSignature,
		DriverCardSlotSelect,
		DownloadDateRange = VUDownloadDateRange
	}
}
