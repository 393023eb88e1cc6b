/*
 * Wraps a SmartanalysisIdentity with a fixed set of role ids, and answers role checks by exact
 * string match against that set.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Principal;

namespace Valvatec.Security.Entities
{
	[Serializable]
	public class SmartanalysisPrincipal : IPrincipal
	{
		private readonly SmartanalysisIdentity _identity;
		private readonly string[] _roleIds;

		internal SmartanalysisPrincipal(SmartanalysisIdentity identity, IEnumerable<string> roleIds)
		{
			_identity = identity;
			// A null role list gives a principal in no role, and ToArray keeps later changes to
			// the caller's sequence out.
			_roleIds = roleIds == null ? new string[0] : roleIds.ToArray();
		}

		public IIdentity Identity
		{
			get { return _identity; }
		}

		public bool IsInRole(string role)
		{
			return _roleIds.Contains(role);
		}
	}
}
