/*
 * Tachograph input source codes 0 to 3, where Off is 0.
 */
namespace Valnenix.digiDevice
{
	public enum TachographSource
	{
		Off = 0x00,
		CANC = 0x03,
		Kline = 0x02,
		D8 = 0x01
	}
}
