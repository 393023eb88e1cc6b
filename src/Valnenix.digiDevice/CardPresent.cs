/*
 * Card slot state; Unknown is -1 and the card kinds count up from 0.
 */
namespace Valnenix.digiDevice
{
	public enum CardPresent
	{
		Unknown = -1,
		CardNotPresent,
		DriverCard,
		WorkshopCard,
		ControlCard,
		CompanyCard
	}
}
