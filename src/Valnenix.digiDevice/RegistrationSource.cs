/*
 * Registration source; Default is -1 and the others count up from 0.
 */
namespace Valnenix.digiDevice
{
	public enum RegistrationSource
	{
		Default = -1,
		Manual,
		TachographUnit
	}
}
