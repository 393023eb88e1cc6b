/*
 * Maps numeric device type codes to names. A member without a value counts on from the one before
 * it, so 4 is followed by 5 and 6. The last member is an alias that shares the value 19.
 */
namespace Valnenix.digiDevice
{
	public enum DeviceTypes
	{
		Unsupported = 0,
		digifobpro = 4,
		digivu,
		digipostpro,
		digidl = 8,
		digicard = 11,
		digiblu,
		iTrack,
		digifob = 15,
		digidleex = 18,
		digivu2,
		digifobpro2,
		digicard2 = 23,
		digiTRK = 25,
		digipostpro2,
		digiDongle = 30,
		digidlb,
		digicard4 = 36,
		TesterMod = 38,
		digidlh = 40,
		FMSGPSMod,
		TagMod,
		digidls = 44,
		digifobpro3,
		digiblu2,
		KlineMod = 48,
		digivu3,
		CBMod,
		vTach,
		vTachDriverKey = 53,
		digitachoVU2 = digivu2
	}
}
