using System;
using System.Security.Principal;

namespace Valvatec.Security.Entities
{
	/// <summary>
	/// A Smartanalysis user as the service knows it. Only a user the service has identified (an id
	/// above zero) counts as authenticated.
	/// </summary>
	[Serializable]
	public class SmartanalysisIdentity : IIdentity
	{
		internal SmartanalysisIdentity(string name, int userId, int userBureauId, int userDepotId, string authenticationType)
		{
			Name = name;
			UserId = userId;
			UserBureauId = userBureauId;
			UserDepotId = userDepotId;
			AuthenticationType = authenticationType;
		}

		public string Name { get; private set; }

		public string AuthenticationType { get; private set; }

		public int UserId { get; private set; }

		public int UserBureauId { get; private set; }

		public int UserDepotId { get; private set; }

		public bool IsAuthenticated
		{
			get { return UserId > 0; }
		}
	}
}
