/*
 * Drives UploadClientServicesManager through login, connection checks, driver card analysis,
 * new-driver lookups, messages, queued uploads and exception logging, against the service that
 * StandInFixture runs. The fixture is shared through the StandIn collection, so these tests run
 * one at a time. Some tests stop the service to create an outage and always start it again in
 * finally. Most tests reuse the single logged-in manager in Shared, while the login tests build
 * their own. What the service received is read back from the files it writes to RecordsFolder.
 */
using System;
using System.Collections.Concurrent;
using System.IO;
using System.Linq;
using System.Threading;
using TestData;
using Valvatec.DigitalTachograph.Entities;
using Valvatec.SmartanalysisD.UploadClient.Library;
using Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf;
using Valvatec.SmartanalysisD.UploadClient.Library.ReadOnly;
using Valvatec.TestData;
using Xunit;

namespace Library.Tests
{
    /// <summary>The tests that talk to the stand-in share one instance and run one after another.</summary>
    [CollectionDefinition("StandIn")]
    public class StandInCollection : ICollectionFixture<StandInFixture>
    {
    }

    /// <summary>
    /// The upload library's jobs as MainController calls them, against the upload-service stand-in.
    /// </summary>
    [Collection("StandIn")]
    public class UploadClientServicesManagerTests
    {
        /// <summary>
        /// The account the fixture's service accepts, used here and by LoggedIn and OfflineRun. The
        /// service reports it as user 7 in bureau 3.
        /// </summary>
        internal const string User = "operator";
        internal const string Password = "secret";
        private const int NorthDepot = 10;
        private const int SouthDepot = 11;

        private readonly StandInFixture _standIn;

        public UploadClientServicesManagerTests(StandInFixture standIn)
        {
            _standIn = standIn;
            // Starts the service again if it does not answer the ping, so each test begins with it
            // running even if an earlier test left it stopped.
            if (!StandInFixture.Answers(_standIn.PingUrl))
            {
                _standIn.Start();
            }
        }

        // Every manager polls the connection; the tests that need no fresh one share this one.
        private static readonly Lazy<UploadClientServicesManager> Shared = new Lazy<UploadClientServicesManager>(LoggedIn);

        /// <summary>
        /// Asserts that login succeeds, so a refused login fails the calling test at once. It then
        /// sets NorthDepot as the current location.
        /// </summary>
        internal static UploadClientServicesManager LoggedIn()
        {
            UploadClientServicesManager manager = UploadClientServicesManager.NewUploadClientServicesManager();
            Assert.True(manager.AuthenticateUser(User, Password, "1.0").IsAuthenticated);
            manager.CurrentLocationId = NorthDepot;
            return manager;
        }

        /// <summary>
        /// Polls up to 300 times, 100 ms apart, which is about 30 seconds. The final assert makes a
        /// timeout fail the test instead of returning quietly.
        /// </summary>
        internal static void WaitUntil(Func<bool> condition)
        {
            for (int i = 0; i < 300 && !condition(); i++)
            {
                Thread.Sleep(100);
            }
            Assert.True(condition());
        }

        /// <summary>
        /// withActivity false builds a card without activity data. A depot ID of -1 is how one test
        /// passes no location.
        /// </summary>
        private static DriverCardDownloadInfo CardDownload(int depotId, bool withActivity = true)
        {
            return (DriverCardDownloadInfo)Downloads.NewDownloads().AddDownload(new DigitalFile { Contents = TachoFileBuilder.DriverCard(false, withActivity) }, "card.ddd", depotId, 3);
        }

        [Fact]
        public void LoginIsAcceptedWithTheUsersDepotsAndMessages()
        {
            UploadClientServicesManager manager = UploadClientServicesManager.NewUploadClientServicesManager();

            AuthenticateUserResult result = manager.AuthenticateUser(User, Password, "1.0");

            Assert.True(result.IsAuthenticated);
            Assert.True(manager.IsAuthenticated);
            Assert.Equal(7, manager.LoggedOnUserId);
            Assert.Equal(3, manager.LoggedOnUserBureauId);
            // The names are sorted because the order of the dictionary's values is not fixed.
            Assert.Equal(new[] { "North depot", "South depot" }, manager.OperatorDepotInfos.Values.Select(d => d.Name).OrderBy(n => n));
            Assert.Equal(2, result.Messages.Length);
            Assert.True(manager.AuthenticateUserCheck(User, Password).IsAuthenticated);
            // The same user with a different password is refused by AuthenticateUserCheck.
            Assert.False(manager.AuthenticateUserCheck(User, "other").IsAuthenticated);
        }

        [Fact]
        public void LoginWithAWrongPasswordIsRefused()
        {
            UploadClientServicesManager manager = UploadClientServicesManager.NewUploadClientServicesManager();

            AuthenticateUserResult result = manager.AuthenticateUser(User, "wrong", "1.0");

            Assert.False(result.IsAuthenticated);
            Assert.False(result.IsAccountLocked);
            Assert.False(manager.IsAuthenticated);
            // A refused login leaves the request queue empty.
            Assert.Equal(0, manager.RequestQueueLength);
        }

        [Fact]
        public void LoginToALockedAccountReportsTheLock()
        {
            // The user name "locked" is reported with IsAccountLocked rather than as a plain wrong
            // password.
            AuthenticateUserResult result = UploadClientServicesManager.NewUploadClientServicesManager().AuthenticateUser("locked", Password, "1.0");

            Assert.False(result.IsAuthenticated);
            Assert.True(result.IsAccountLocked);
        }

        [Fact]
        public void ConnectionTestSucceedsWithoutErrors()
        {
            CheckConnectionResult result = Shared.Value.CheckConnection();

            Assert.StartsWith("OK", result.Result);
            Assert.Null(result.ErrorInformation);
        }

        [Fact]
        public void ConnectionTestReportsTheFailureWhenTheServiceIsDown()
        {
            UploadClientServicesManager manager = Shared.Value;
            _standIn.Stop();
            try
            {
                CheckConnectionResult result = manager.CheckConnection();

                // With the service down, CheckConnection does not throw. It returns exactly one
                // exception in ErrorInformation.ApplicationExceptions.
                Assert.IsAssignableFrom<Exception>(result.ErrorInformation.ApplicationExceptions.Single());
            }
            finally
            {
                _standIn.Start();
            }
        }

        [Fact]
        public void DriverCardAnalysisAndShiftSelectionComeFromTheCard()
        {
            UploadClientServicesManager manager = Shared.Value;
            DriverCardDownloadInfo analysed, selected;

            // The final true asks for the shift selection as well as the analysis. SouthDepot is
            // used so that both of the card's vehicles come back unknown.
            manager.DoDriverCardAnalysis(CardDownload(SouthDepot), "en-GB", true, true, out analysed, out selected, true);

            // The card's last day is Saturday with 1h45 driving; its fixed week has 15h30 driving,
            // 18h15 of driving and work, and a Tuesday whose longest rest is 9 hours.
            DriverCardAnalysisInfo analysis = analysed.DriverCardAnalysisInfo;
            Assert.Equal(TachoFileBuilder.WeekStart.AddDays(-7), analysis.AnalysisFromDate);
            // The remainders are traced from the figures in the comment above: 540 − 105 = 435
            // daily, 3360 − 930 = 2430 weekly driving, and 3600 − 1095 = 2505 weekly driving and
            // work.
            Assert.Equal(540 - 105, analysis.RemainingDailyDriveMins);
            Assert.Equal(3360 - 930, analysis.RemainingWeeklyDriveTimeMins);
            Assert.Equal(3600 - 1095, analysis.RemainingWeeklyWorkingTimeMins);
            // The Tuesday whose longest rest is 9 hours counts as the one reduced daily rest. The
            // single message, of type 1000, is dated on that Tuesday.
            Assert.Equal(1, analysis.ReducedDailyRestCount);
            Assert.Equal(0, analysis.DrivingIncreasedThisWeekCount);
            AnalysisMessage message = analysed.AnalysisMessages.Single();
            Assert.Equal(1000, message.WorkingPeriodMessageTypeId);
            Assert.Equal(TachoFileBuilder.WeekStart.AddDays(1), message.MessageDateTime);
            Assert.NotNull(analysed.DailyRecords);
            Assert.Equal(TachoFileBuilder.Surname, analysed.CardHolderSurname);

            // The South depot knows none of the card's vehicles.
            Assert.Equal(new[] { TachoFileBuilder.Vehicle1, TachoFileBuilder.Vehicle2 }, selected.UnknownVehicles.OrderBy(v => v));
            Assert.Equal(4, selected.TachoRecords.Count);
            Assert.Equal(SouthDepot, selected.DownloadDepotId);
        }

        [Fact]
        public void DriverCardAnalysisWithoutALocationMakesNoCall()
        {
            DriverCardDownloadInfo analysed, selected;

            // The optional last argument is left out. With a location of -1, both outputs are null
            // and no exception is thrown.
            Shared.Value.DoDriverCardAnalysis(CardDownload(-1), "en-GB", true, true, out analysed, out selected);

            Assert.Null(analysed);
            Assert.Null(selected);
        }

        [Fact]
        public void DriverCardAnalysisReportsTheFailureWhenTheServiceIsDown()
        {
            UploadClientServicesManager manager = Shared.Value;
            DriverCardDownloadInfo analysed = null, selected = null;
            _standIn.Stop();
            try
            {
                // With the service down, the analysis throws and both outputs stay null.
                Assert.ThrowsAny<Exception>(() => manager.DoDriverCardAnalysis(CardDownload(NorthDepot), "en-GB", true, true, out analysed, out selected));
                Assert.Null(analysed);
                Assert.Null(selected);
            }
            finally
            {
                _standIn.Start();
            }
        }

        [Fact]
        public void ShiftSelectionOfACardWithoutActivityHasNoShifts()
        {
            DriverCardDownloadInfo analysed, selected;

            Shared.Value.DoDriverCardAnalysis(CardDownload(NorthDepot, false), "en-GB", true, true, out analysed, out selected, true);

            Assert.NotNull(analysed);
            // A card without activity still gets an analysis, but its selection has null
            // TachoRecords rather than an empty list.
            Assert.Null(selected.TachoRecords);
        }

        [Fact]
        public void NewDriverCheckCompletesAsynchronously()
        {
            UploadClientServicesManager manager = Shared.Value;
            BlockingCollection<GetIsNewDriverResult> results = new BlockingCollection<GetIsNewDriverResult>();
            // The result arrives through the event. The BlockingCollection lets the test wait up
            // to 30 seconds for it.
            manager.GetIsNewDriverAsyncCompleted += (sender, result) => results.Add(result);

            // TickCount makes the driver ID unique, so the service has not seen it before and
            // answers IsNewDriver true.
            manager.GetIsNewDriverAsync(NorthDepot, "NEVERSEEN" + Environment.TickCount, TachoFileBuilder.IssuingMemberState);

            GetIsNewDriverResult answer;
            Assert.True(results.TryTake(out answer, 30000));
            Assert.True(answer.IsNewDriver);
            // The completed flag is polled rather than assumed to be set when the event fires.
            WaitUntil(() => manager.HasGetIsNewDriverAsyncCompleted);
            Assert.False(manager.HasGetIsNewDriverAsyncErrored);
        }

        [Fact]
        public void MessagesAreFetchedAndOneIsAcknowledged()
        {
            UploadClientServicesManager manager = Shared.Value;

            MessageInfo[] messages = manager.GetMessages(manager.LoggedOnUserId, "1.0").Messages;

            // Exactly one message is mandatory, and its content is HTML.
            Assert.True(messages.Single(m => m.IsMandatory).ContentType == ContentType.HTML);
            MessageInfo toAcknowledge = messages.Single(m => m.AcknowledgementRequired);
            Assert.True(manager.AcknowledgeMessage(toAcknowledge.UserMessageId).Sucessfull);
            // Acknowledging the mandatory message is refused, while the message that needs
            // acknowledgement succeeds and then reads back with Status 2.
            Assert.False(manager.AcknowledgeMessage(messages.Single(m => m.IsMandatory).UserMessageId).Sucessfull);
            Assert.Equal(2, manager.GetMessages(manager.LoggedOnUserId, "1.0").Messages.Single(m => m.UserMessageId == toAcknowledge.UserMessageId).Status);
        }

        [Fact]
        public void UploadsQueuedOfflineAreKeptForTheNextRunAndSentWhenTheServiceIsBack()
        {
            // The GUID keeps the record files of this run apart from any others in RecordsFolder.
            string name = "offline-" + Guid.NewGuid();
            byte[] card = CardDownload(NorthDepot).DriverCardMasterFile.Contents;
            VuDownloadInfo vu = (VuDownloadInfo)Downloads.NewDownloads().AddDownload(new DigitalFile { Contents = TachoFileBuilder.VuDownload(false) }, name + ".vu", NorthDepot, 3);

            // An earlier run of the program, in its own application domain: it logs in, loses the
            // service and queues a card and a VU upload, then ends.
            AppDomain earlierRun = AppDomain.CreateDomain("Earlier run", null, AppDomain.CurrentDomain.SetupInformation);
            // OfflineRun derives from MarshalByRefObject, so this returns a proxy and its calls
            // run inside earlierRun.
            OfflineRun run = (OfflineRun)earlierRun.CreateInstanceAndUnwrap(typeof(OfflineRun).Assembly.FullName, typeof(OfflineRun).FullName);
            run.LogIn();
            // The service is stopped after the earlier run has logged in but before it queues
            // anything.
            _standIn.Stop();
            // 2 means both the card upload and the VU upload were added to that run's queue.
            Assert.Equal(2, run.QueueWhileOffline(card, vu.VuMasterFile.Contents, name));
            AppDomain.Unload(earlierRun);

            // Once the service is back, this process's logged-in manager sends what that run left queued.
            _standIn.Start();
            UploadClientServicesManager manager = Shared.Value;

            // Waits until both uploads carrying the name have upload records.
            WaitUntil(() => Directory.GetFiles(_standIn.RecordsFolder, "upload-*.txt").Count(f => File.ReadAllText(f).Contains(name)) == 2);
            // The bytes the service stored must equal the bytes that were queued.
            Assert.Equal(card, Recorded("QueueSmartcardUpload", name + ".ddd"));
            Assert.Equal(vu.VuMasterFile.Contents, Recorded("QueueVuUpload", name + ".vu"));

            // The uploaded card makes its driver known to the service.
            BlockingCollection<GetIsNewDriverResult> results = new BlockingCollection<GetIsNewDriverResult>();
            manager.GetIsNewDriverAsyncCompleted += (sender, result) => results.Add(result);
            manager.GetIsNewDriverAsync(NorthDepot, TachoFileBuilder.DriverIdentification, TachoFileBuilder.IssuingMemberState);
            GetIsNewDriverResult answer;
            Assert.True(results.TryTake(out answer, 30000));
            Assert.False(answer.IsNewDriver);
        }

        /// <summary>
        /// Finds the one upload record whose text has both the operation line and the filename
        /// line, each ending in "\n". Single throws if there is no such record or more than one. It
        /// returns the bytes of the .ddd file beside that record, which has the same base name.
        /// </summary>
        private byte[] Recorded(string operation, string originalFilename)
        {
            string record = Directory.GetFiles(_standIn.RecordsFolder, "upload-*.txt")
                .Single(f => File.ReadAllText(f).Contains("Operation: " + operation + "\n") && File.ReadAllText(f).Contains("OriginalFilename: " + originalFilename + "\n"));
            return File.ReadAllBytes(Path.ChangeExtension(record, ".ddd"));
        }

        [Fact]
        public void ADismissedUploadIsRequeuedFromTheDeadLetters()
        {
            UploadClientServicesManager manager = Shared.Value;
            // Events are tagged with their request ID and kept in the order they were raised, so
            // events from other requests can be filtered out.
            ConcurrentQueue<Tuple<Guid, string>> events = new ConcurrentQueue<Tuple<Guid, string>>();
            manager.UploadFailed += (sender, e) => events.Enqueue(Tuple.Create(e.RequestId, "failed"));
            manager.UploadEnqueued += (sender, e) => events.Enqueue(Tuple.Create(e.RequestId, "enqueued"));

            // The service refuses an upload for a depot it does not know; the request is dismissed.
            Guid id = manager.QueueSmartcardUpload(new QueueUploadRequest
            {
                DepotId = 99,
                DigitalFileContents = CardDownload(NorthDepot).DriverCardMasterFile.Contents,
                OriginalFilename = "unknown-depot.ddd",
                SourceDeviceType = (int)SourceDeviceType.Reader,
                UserId = manager.LoggedOnUserId,
                ClientDownloadTimestampUtc = DateTime.UtcNow
            });
            Func<string[]> eventsOfTheRequest = () => events.Where(e => e.Item1 == id).Select(e => e.Item2).ToArray();
            // The first round is an "enqueued" event followed by a "failed" event.
            WaitUntil(() => eventsOfTheRequest().Length == 2);

            // The failure is reported before the request reaches the dead letters.
            WaitUntil(() =>
            {
                // RequeueDeadLetterRequests is called again on every poll until the request has
                // reached the dead letters. A single call made straight after the failure event
                // could find nothing to requeue.
                manager.RequeueDeadLetterRequests();
                return eventsOfTheRequest().Length > 2;
            });

            WaitUntil(() => eventsOfTheRequest().Length == 4);
            // The requeued request is refused again, so the events repeat as a second "enqueued"
            // and "failed" pair.
            Assert.Equal(new[] { "enqueued", "failed", "enqueued", "failed" }, eventsOfTheRequest());
        }

        [Fact]
        public void LogExceptionReachesTheLoggingService()
        {
            UploadClientServicesManager manager = Shared.Value;
            string marker = Guid.NewGuid().ToString();

            manager.LogException(new InvalidOperationException(marker), "while testing", "CachedString430");

            // Exactly one log record must contain the GUID marker. It has to carry the logged-on
            // user and the context text.
            string record = Directory.GetFiles(_standIn.RecordsFolder, "log-*.txt").Select(File.ReadAllText).Single(text => text.Contains(marker));
            Assert.Contains("UserId: 7; Username: operator", record);
            Assert.Contains("Message: [while testing]", record);
        }
    }

    /// <summary>
    /// The part of an earlier run of the program that queues uploads while the service is down.
    /// </summary>
    public class OfflineRun : MarshalByRefObject
    {
        /// <summary>
        /// Set by LogIn. QueueWhileOffline reads it, so LogIn must be called first.
        /// </summary>
        private UploadClientServicesManager _manager;

        public void LogIn()
        {
            _manager = UploadClientServicesManagerTests.LoggedIn();
        }

        /// <summary>
        /// Returns by how much the queue grew.
        /// </summary>
        public int QueueWhileOffline(byte[] card, byte[] vu, string name)
        {
            // Both of the run's connection monitors poll once a second.
            UploadClientServicesManagerTests.WaitUntil(() => !_manager.OnlineStatusIsConnected);
            // Queueing waits 1.5 seconds past the status change, which is longer than one polling
            // interval.
            Thread.Sleep(1500);
            // The queue length is taken before queueing, so requests already in the queue are not
            // counted in the result.
            int queueLength = _manager.RequestQueueLength;
            _manager.QueueSmartcardUpload(new QueueUploadRequest { DepotId = 10, DigitalFileContents = card, OriginalFilename = name + ".ddd", SourceDeviceType = 1, UserId = _manager.LoggedOnUserId, ClientDownloadTimestampUtc = DateTime.UtcNow });
            _manager.QueueVuUpload(new QueueUploadRequest { DepotId = 10, DigitalFileContents = vu, OriginalFilename = name + ".vu", SourceDeviceType = 2, UserId = _manager.LoggedOnUserId, ClientDownloadTimestampUtc = DateTime.UtcNow });
            // Waits a second after queueing before measuring the queue again.
            Thread.Sleep(1000);
            return _manager.RequestQueueLength - queueLength;
        }
    }
}
