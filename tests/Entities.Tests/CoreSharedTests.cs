/*
 * ArrayCopyTo(source, start, length) returns length bytes from start. A zero length gives an empty
 * array even when start is past the end, and a range ending past the end (3 + 3 or 5 + 1 against 5
 * bytes) throws ArgumentOutOfRangeException.
 */
using System;
using Valvatec.Core.Shared;
using Xunit;

namespace Entities.Tests
{
	public class CoreSharedTests
	{
		[Fact]
		public void ArrayCopyToCopiesTheRangeAndRefusesOneOutside()
		{
			byte[] source = { 1, 2, 3, 4, 5 };

			Assert.Equal(new byte[] { 3, 4, 5 }, Utilities.ArrayCopyTo(source, 2, 3));
			Assert.Empty(Utilities.ArrayCopyTo(source, 9, 0));
			Assert.Throws<ArgumentOutOfRangeException>(() => Utilities.ArrayCopyTo(source, 3, 3));
			Assert.Throws<ArgumentOutOfRangeException>(() => Utilities.ArrayCopyTo(source, 5, 1));
		}
	}
}
