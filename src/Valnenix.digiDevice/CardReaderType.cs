/*
 * Card reader kinds, valued 0 and 1 in declared order.
 */
namespace Valnenix.digiDevice
{
	public enum CardReaderType
	{
		digicard,
		PCSC
	}
}
