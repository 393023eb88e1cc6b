namespace Valvatec.Smartanalysis.Dtco.BusinessObjects
{
	public static class Constants
	{
		/// <summary>
		/// Registration of a tacho record whose time matches none of the card's vehicle records.
		/// </summary>
		public const string STR_NO_REG = "NO REG";

		/// <summary>
		/// A break (rest, or time without the card in a vehicle) of at least this many minutes
		/// ends a driver shift: 9 hours, the reduced daily rest of Regulation (EC) 561/2006.
		/// </summary>
		public const int QUALIFYING_REST_MINUTES = 9 * 60;
	}
}
