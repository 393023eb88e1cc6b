/*
 * Auxiliary button actions; Default is -1 and the rest count up from 0.
 */
namespace Valnenix.digiDevice
{
	public enum AuxiliaryButtonFunction
	{
		Default = -1,
		None,
		Download,
		GPSSuppress,
		FastSensor,
		SlowSensor
	}
}
