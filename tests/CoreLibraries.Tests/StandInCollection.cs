using TestData;
using Xunit;

namespace CoreLibraries.Tests
{
    /// <summary>The tests that talk to the stand-in share one instance and run one after another.</summary>
    [CollectionDefinition("StandIn")]
    public class StandInCollection : ICollectionFixture<StandInFixture>
    {
    }
}
