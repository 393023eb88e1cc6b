/*
 * LED states numbered 0 to 4 under [Flags], so Both (3) equals Green | Red.
 */
using System;

namespace Valnenix.digiDevice
{
	[Flags()]
	public enum LEDColor
	{
		Off = 0,
		Green,
		Red,
		Both,
		Auto
	}
}
