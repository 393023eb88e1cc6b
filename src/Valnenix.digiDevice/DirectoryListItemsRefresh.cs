/*
 * Internal callback that returns directory items and gives a requiresArchiving count through its
 * out parameter.
 */
using System.Collections.Generic;

namespace Valnenix.digiDevice
{
	internal delegate List<DirectoryListItem> DirectoryListItemsRefresh(out int requiresArchiving);
}
