/*
 * Equipment kinds numbered 0 to 7, with 0 reserved.
 */
namespace Valnenix.digiDevice
{
	public enum EquipmentType
	{
		Reserved = 0,
		DriverCard,
		WorkshopCard,
		ControlCard,
		CompanyCard,
		ManufacturingCard,
		VehicleUnit,
		MotionSensor
	}
}
