/*
 * Queues a card upload whose offline behavior expired a minute ago, through Agent on the database
 * queue of an ExtendedRequestManager, and then starts automatic dispatch. The test expects the
 * request to be dispatched as Expired, the queue to be left empty, and no upload record for it in
 * the service's records folder. It belongs to the StandIn collection, so it runs one at a time
 * with the other tests that use the service.
 */
using System;
using System.Collections.Concurrent;
using System.IO;
using Microsoft.Practices.SmartClient.DisconnectedAgent;
using TestData;
using Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf;
using Valvatec.SmartanalysisD.UploadClient.Library.DSA.DigitalSmartManagerServiceClient;
using Valvatec.SmartClient.DisconnectedAgent;
using Xunit;

namespace Library.Tests
{
    [Collection("StandIn")]
    public class DisconnectedAgentTests
    {
        private readonly StandInFixture _standIn;

        public DisconnectedAgentTests(StandInFixture standIn)
        {
            _standIn = standIn;
        }

        [Fact]
        public void AnExpiredRequestGoesToTheDeadLettersUnsent()
        {
            ExtendedRequestManager manager = ExtendedDatabaseRequestManagerInitializer.Initialize("ExpiryTestQueue", new ExtendedProxyAttributes());
            ConcurrentDictionary<Guid, DispatchResult> dispatched = new ConcurrentDictionary<Guid, DispatchResult>();
            // Results are stored by request ID, so the wait below can look up this one request.
            manager.RequestDispatched += (sender, e) => dispatched[e.Request.RequestId] = e.Result;
            OfflineBehavior behavior = Agent.GetQueueSmartcardUploadDefaultBehavior();
            behavior.Expiration = DateTime.Now.AddMinutes(-1);
            // The GUID in the name means the search of the record files below can match only this
            // test's upload.
            string name = "expired-" + Guid.NewGuid() + ".ddd";

            Guid id = new Agent(manager.RequestQueue).QueueSmartcardUpload(new QueueUploadRequest { DepotId = 10, DigitalFileContents = new byte[] { 1 }, OriginalFilename = name }, behavior);
            // Dispatch starts only after the request is queued, so expiry is judged when the
            // request is dispatched.
            manager.StartAutomaticDispatch();

            UploadClientServicesManagerTests.WaitUntil(() => dispatched.ContainsKey(id));
            Assert.Equal(DispatchResult.Expired, dispatched[id]);
            Assert.Equal(0, manager.RequestQueue.GetCount());
            Assert.DoesNotContain(Directory.GetFiles(_standIn.RecordsFolder, "upload-*.txt"), f => File.ReadAllText(f).Contains(name));
        }
    }
}
