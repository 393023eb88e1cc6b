/*
 * Sends an exception through the named Enterprise Library exception policy and checks the result.
 * The policy must not ask for a rethrow. Exactly one log-*.txt record in the fixture's records
 * folder must carry the entry for that exception, in the expected text layout.
 */
using System;
using System.IO;
using System.Linq;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using TestData;
using Xunit;

namespace CoreLibraries.Tests
{
    [Collection("StandIn")]
    public class LoggingTests
    {
        private readonly StandInFixture _standIn;

        public LoggingTests(StandInFixture standIn)
        {
            _standIn = standIn;
        }

        [Fact]
        public void ExceptionPolicyLogsThroughWebServiceTraceListenerToTheStandIn()
        {
            // A fresh GUID marks this test's record, since the records folder can hold entries
            // from other runs.
            string marker = Guid.NewGuid().ToString();

            bool rethrow = ExceptionPolicy.HandleException(new ApplicationException(marker), "CachedString430");

            Assert.False(rethrow);
            // Single fails if no record, or more than one, contains the marker.
            string record = Directory.GetFiles(_standIn.RecordsFolder, "log-*.txt").Select(File.ReadAllText).Single(text => text.Contains(marker));
            Assert.StartsWith("LogFullEntry\nCategory: General\nPriority: 100\nEventId: 100\nSeverity: Error\nTitle: General (100) -", record);
            Assert.Contains("Error [General] Upload client exception: System.ApplicationException: " + marker, record);
        }
    }
}
