/*
 * Server kinds numbered 0 to 2 in declared order.
 */
namespace Valnenix.digiDevice
{
	public enum ServerTypes
	{
		digiCentral,
		digiFFS,
		digiConnect
	}
}
