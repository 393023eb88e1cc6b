using System.Collections.Generic;

namespace Valvatec.Security.Entities
{
	public static class SmartanalysisPrincipalFactory
	{
		/// <summary>
		/// A userDepotId of -1 means the user is not tied to one depot.
		/// </summary>
		public static SmartanalysisPrincipal ConstructSmartanalysisPrincipal(string userName, int userId, int userBureauId, int userDepotId, string authenticationType, IEnumerable<string> roleIds, IEnumerable<int> permissionIds)
		{
			return new SmartanalysisPrincipal(new SmartanalysisIdentity(userName, userId, userBureauId, userDepotId, authenticationType), roleIds);
		}
	}
}
