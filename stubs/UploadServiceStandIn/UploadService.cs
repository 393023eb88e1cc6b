// Stand-in for the remote upload service (the upload library's IDigitalSmartManagerService): a user table (one account locked),
// two depots, two messages (one mandatory, one to acknowledge), the drivers' hours analysis of the card bytes it is
// sent, and every queued upload recorded in the records folder as upload-<time>-<n>.ddd (the bytes) and .txt (the
// request's fields and the card's driver). A driver is new until a card of theirs has been uploaded.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.ServiceModel;
using System.Threading;
using Valvatec.DigitalTachograph.Entities;
using Valvatec.SmartanalysisD.UploadClient.Library;
using Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf;
using Activity = Valvatec.DigitalTachograph.Entities.ActivityChangeInfo.ActivityType;

namespace UploadServiceStandIn
{
    internal sealed class UploadService : IDigitalSmartManagerService
    {
        private const string Password = "secret";
        private const int DailyDrivingMins = 540;
        private const int WeeklyDrivingMins = 3360;
        private const int WeeklyWorkingMins = 3600;
        private const int DailyRestMins = 660;
        private const int ContinuousDrivingMins = 270;
        private const int BreakMins = 45;

        private static readonly object _lock = new object();
        private static readonly HashSet<long> _acknowledged = new HashSet<long>();
        private static int _count;

        private static readonly Dictionary<string, int> _users = new Dictionary<string, int> { { "operator", 7 }, { "locked", 8 } };
        private static readonly Dictionary<int, string[]> _fleets = new Dictionary<int, string[]> { { 10, new[] { "AB12CDE", "XY34ZZZ" } }, { 11, new string[0] } };

        private static Dictionary<int, DepotInfo> Depots()
        {
            return new Dictionary<int, DepotInfo>
            {
                { 10, new DepotInfo { DepotId = 10, Name = "North depot", OperatorId = 1, OperatorName = "Stand-in haulage", DefaultJourneyType = '0', Status = 'A', Type = 'D' } },
                { 11, new DepotInfo { DepotId = 11, Name = "South depot", OperatorId = 1, OperatorName = "Stand-in haulage", DefaultJourneyType = '1', Status = 'A', Type = 'D' } },
            };
        }

        private static MessageInfo[] Messages()
        {
            lock (_lock)
            {
                return new[]
                {
                    new MessageInfo { UserMessageId = 1, HeaderText = "Service notice", MessageCategory = MessageCategory.Alert, ContentType = ContentType.HTML, IsMandatory = true, Status = 3,
                        MessageText = "<html><body><p>Uploads are paused on Sunday from 02:00 to 04:00 UTC for maintenance.</p></body></html>" },
                    new MessageInfo { UserMessageId = 2, HeaderText = "Drivers' hours guide", MessageCategory = MessageCategory.Information, ContentType = ContentType.HTML, AcknowledgementRequired = true,
                        Status = _acknowledged.Contains(2) ? 2 : 3, MessageText = "<html><body><p>Please read the new drivers' hours guide and acknowledge it.</p></body></html>" },
                };
            }
        }

        public AuthenticateUserResult AuthenticateUser(AuthenticateUserRequest request)
        {
            int userId;
            bool known = request.Username != null && _users.TryGetValue(request.Username, out userId) && request.Password == Password;
            if (!known)
            {
                return new AuthenticateUserResult { Messages = new MessageInfo[0], RoleIds = new string[0], PermissionIds = new int[0] };
            }
            if (request.Username == "locked")
            {
                return new AuthenticateUserResult { IsAccountLocked = true, Messages = new MessageInfo[0], RoleIds = new string[0], PermissionIds = new int[0] };
            }
            return new AuthenticateUserResult
            {
                IsAuthenticated = true,
                UserId = _users[request.Username],
                UserBureauId = 3,
                RoleIds = new[] { "Uploader" },
                PermissionIds = new[] { 1 },
                OperatorDepotsInfo = Depots(),
                Messages = Messages(),
            };
        }

        public CheckConnectionResult CheckConnection(CheckConnectionRequest request)
        {
            return new CheckConnectionResult { Result = "OK " + DateTime.UtcNow.ToString("o") };
        }

        public GetMessagesResult GetMessages(GetMessagesRequest request)
        {
            return new GetMessagesResult { Messages = _users.ContainsValue(request.UserId) ? Messages() : new MessageInfo[0] };
        }

        public AcknowledgeMessageResult AcknowledgeMessage(AcknowledgeMessageRequest request)
        {
            bool acknowledged = Messages().Any(m => m.UserMessageId == request.UserMessageId && m.AcknowledgementRequired);
            if (acknowledged)
            {
                lock (_lock)
                {
                    _acknowledged.Add(request.UserMessageId);
                }
            }
            return new AcknowledgeMessageResult { Sucessfull = acknowledged };
        }

        public GetIsNewDriverResult GetIsNewDriver(GetIsNewDriverRequest request)
        {
            CheckDepot(request.DownloadDepotId);
            return new GetIsNewDriverResult { IsNewDriver = IsNewDriver(request.IssuingMemberStateId, request.OwnerIdentifier) };
        }

        public GetDriverDataResult GetDriverData(GetDriverDataRequest request)
        {
            CheckDepot(request.DownloadDepotId);
            DriverCardMasterFile card = ReadDriverCard(request.DriverCardMasterFileContents);
            if (card == null)
            {
                throw new FaultException<SenderFault>(new SenderFault { Message = "Not a driver card." }, "Not a driver card.");
            }
            DriverCardIdentification identification = card.DriverCardIdentification;
            bool isNewDriver = IsNewDriver(identification.CardIssuingMemberState.IntValue, identification.CardNumber.CardHolderIdentification.Value);
            return new GetDriverDataResult
            {
                AnalysisInfo = request.IsAnalysisRequired ? Analyse(card) : null,
                DriverHomeDepotJourneyType = Depots()[request.DownloadDepotId].DefaultJourneyType.ToString(),
                DriverLatestChartDate = DateTime.MinValue,
                IsNewDriver = isNewDriver,
                MandateSelectShifts = isNewDriver,
                UnknownVehicles = UnknownVehicles(request.DownloadDepotId, card.GetVehiclesUsedFile() == null ? new string[0]
                    : card.GetVehiclesUsedFile().CardVehicleRecords.Select(v => v.VehicleRegistration.VehicleRegistrationNumber.Trim())),
            };
        }

        public QueueUploadResult QueueSmartcardUpload(QueueUploadRequest request)
        {
            return Record("QueueSmartcardUpload", request);
        }

        public QueueUploadResult QueueVuUpload(QueueUploadRequest request)
        {
            return Record("QueueVuUpload", request);
        }

        public GetJourneyTypeForDepotResult GetJourneyTypeForDepot(GetJourneyTypeForDepotRequest request)
        {
            CheckDepot(request.DepotId);
            return new GetJourneyTypeForDepotResult { JourneyType = Depots()[request.DepotId].DefaultJourneyType.Value - '0' };
        }

        public GetUnknownVehiclesResult GetUnknownVehicles(GetUnknownVehiclesRequest request)
        {
            CheckDepot(request.DepotId);
            return new GetUnknownVehiclesResult { UnknownVehicles = UnknownVehicles(request.DepotId, request.VehiclesInDownload ?? new string[0]) };
        }

        public GetLatestChartDateForDriverResult GetLatestChartDateForDriver(GetLatestChartDateForDriverRequest request)
        {
            return new GetLatestChartDateForDriverResult { LatestChartDate = DateTime.MinValue };
        }

        public GetDriverAlertListResult GetDriverAlertList(GetDriverAlertListRequest request)
        {
            return new GetDriverAlertListResult { AlertDriversList = new DriverAlertInfo[0] };
        }

        public GetAnalysisDataForDebugResult GetAnalysisDataForDebug(GetDriverDataRequest request)
        {
            return new GetAnalysisDataForDebugResult();
        }

        private static void CheckDepot(int depotId)
        {
            if (!_fleets.ContainsKey(depotId))
            {
                throw new FaultException<SenderFault>(new SenderFault { Message = "Unknown depot " + depotId + "." }, "Unknown depot " + depotId + ".");
            }
        }

        private static string[] UnknownVehicles(int depotId, IEnumerable<string> registrations)
        {
            return registrations.Where(r => r.Length > 0 && !_fleets[depotId].Contains(r)).Distinct().ToArray();
        }

        private static DriverCardMasterFile ReadDriverCard(byte[] contents)
        {
            try
            {
                using (DigitalTachoCardFileReader reader = new DigitalTachoCardFileReader(new DigitalTachoFileReaderSourceDeviceInfo { ContentsBuffer = contents }))
                {
                    return reader.Read() as DriverCardMasterFile;
                }
            }
            catch (Exception)
            {
                return null;
            }
        }

        private static bool IsNewDriver(int memberState, string ownerIdentifier)
        {
            string line = "Driver: " + memberState + "/" + ownerIdentifier;
            return !Directory.GetFiles(StandInHost.RecordsFolder, "upload-*.txt").Any(f => File.ReadAllLines(f).Contains(line));
        }

        private static QueueUploadResult Record(string operation, QueueUploadRequest request)
        {
            CheckDepot(request.DepotId);
            string driver = string.Empty;
            DriverCardMasterFile card = request.SourceDeviceType == (int)SourceDeviceType.Reader ? ReadDriverCard(request.DigitalFileContents) : null;
            if (card != null)
            {
                driver = card.DriverCardIdentification.CardIssuingMemberState.IntValue + "/" + card.DriverCardIdentification.CardNumber.CardHolderIdentification.Value;
            }
            string name = Path.Combine(StandInHost.RecordsFolder, string.Format("upload-{0:yyyyMMddHHmmssfff}-{1}", DateTime.UtcNow, Interlocked.Increment(ref _count)));
            File.WriteAllBytes(name + ".ddd", request.DigitalFileContents ?? new byte[0]);
            File.WriteAllText(name + ".txt", string.Format("Operation: {0}\nUserId: {1}\nDepotId: {2}\nOriginalFilename: {3}\nSourceDeviceType: {4}\nIsAgencyDriver: {5}\nClientDownloadTimestampUtc: {6:o}\nTachoRecordInfos: {7}\nDriver: {8}\n",
                operation, request.UserId, request.DepotId, request.OriginalFilename, request.SourceDeviceType, request.IsAgencyDriver, request.ClientDownloadTimestampUtc,
                request.TachoRecordInfos == null ? 0 : request.TachoRecordInfos.Length, driver));
            return new QueueUploadResult();
        }

        /// <summary>
        /// The drivers' hours of the card's last day and fixed week, with a message for each day of this and the
        /// previous week whose driving is over 9 hours or whose longest rest is under 11 hours.
        /// </summary>
        private static DriverCardAnalysisInfo Analyse(DriverCardMasterFile card)
        {
            DriverActivityDataFile activity = card.GetDriverActivityDataFile();
            List<CardActivityDailyRecord> days = activity == null ? new List<CardActivityDailyRecord>() : activity.CardActivityDailyRecords;
            CardActivityDailyRecord lastDay = days.LastOrDefault();
            DateTime weekStart = Utilities.GetFixedWeekStart(lastDay == null ? DateTime.UtcNow : lastDay.ActivityRecordDate);
            DriverCardAnalysisInfo info = new DriverCardAnalysisInfo { AnalysisFromDate = weekStart.AddDays(-7) };
            List<AnalysisMessage> messages = new List<AnalysisMessage>();
            int weekDriving = 0, weekWorking = 0;
            foreach (CardActivityDailyRecord day in days.Where(d => d.ActivityRecordDate >= info.AnalysisFromDate))
            {
                int[] minutes = new int[4];
                int longestRest = 0, rest = 0, continuousDriving = 0, lastDrivingEnd = -1;
                for (int i = 0; i < day.ActivityChangeInfos.Count; i++)
                {
                    ActivityChangeInfo change = day.ActivityChangeInfos[i];
                    int length = (i + 1 < day.ActivityChangeInfos.Count ? day.ActivityChangeInfos[i + 1].Minutes : 1440) - change.Minutes;
                    minutes[(int)change.Activity & 3] += length;
                    rest = change.Activity == Activity.REST ? rest + length : 0;
                    longestRest = Math.Max(longestRest, rest);
                    if (change.Activity == Activity.DRIVING)
                    {
                        continuousDriving += length;
                        lastDrivingEnd = change.Minutes + length;
                    }
                    else if (rest >= BreakMins)
                    {
                        continuousDriving = 0;
                    }
                }
                if (minutes[(int)Activity.DRIVING] > DailyDrivingMins)
                {
                    messages.Add(Message(1001, day, "Daily driving of " + Utilities.GetMinsAsHoursAndMins(minutes[(int)Activity.DRIVING]) + " is over 9 hours."));
                }
                bool worked = minutes[(int)Activity.DRIVING] + minutes[(int)Activity.WORK] > 0;
                if (worked && longestRest < DailyRestMins)
                {
                    messages.Add(Message(1000, day, "Daily rest of " + Utilities.GetMinsAsHoursAndMins(longestRest) + " is under 11 hours."));
                }
                if (day.ActivityRecordDate >= weekStart)
                {
                    weekDriving += minutes[(int)Activity.DRIVING];
                    weekWorking += minutes[(int)Activity.DRIVING] + minutes[(int)Activity.WORK];
                    info.DrivingIncreasedThisWeekCount += minutes[(int)Activity.DRIVING] > DailyDrivingMins ? 1 : 0;
                    info.ReducedDailyRestCount += worked && longestRest < DailyRestMins ? 1 : 0;
                }
                if (day == lastDay)
                {
                    info.RemainingDailyDriveMins = Math.Max(0, DailyDrivingMins - minutes[(int)Activity.DRIVING]);
                    info.MinRestRequiredMins = continuousDriving >= ContinuousDrivingMins ? BreakMins : 0;
                    if (lastDrivingEnd >= 0)
                    {
                        info.NextRestRequired = day.ActivityRecordDate.Date.AddMinutes(lastDrivingEnd + Math.Max(0, ContinuousDrivingMins - continuousDriving));
                    }
                }
            }
            info.RemainingWeeklyDriveTimeMins = Math.Max(0, WeeklyDrivingMins - weekDriving);
            info.RemainingWeeklyWorkingTimeMins = Math.Max(0, WeeklyWorkingMins - weekWorking);
            info.AnalysisMessages = messages.ToArray();
            return info;
        }

        private static AnalysisMessage Message(int type, CardActivityDailyRecord day, string text)
        {
            return new AnalysisMessage { WorkingPeriodMessageTypeId = type, MessageDate = day.ActivityRecordDate.Date, MessageDateTime = day.ActivityRecordDate.Date, FullText = text };
        }

        // The contract also declares the asynchronous pairs; each completes at once with the synchronous answer.
        private static IAsyncResult Done<T>(T result, AsyncCallback callback, object state)
        {
            Completed<T> completed = new Completed<T>(result, state);
            if (callback != null)
            {
                callback(completed);
            }
            return completed;
        }

        private static T End<T>(IAsyncResult result)
        {
            return ((Completed<T>)result).Result;
        }

        private sealed class Completed<T> : IAsyncResult
        {
            public Completed(T result, object state)
            {
                Result = result;
                AsyncState = state;
            }

            public T Result { get; private set; }
            public object AsyncState { get; private set; }
            public WaitHandle AsyncWaitHandle { get { return new ManualResetEvent(true); } }
            public bool CompletedSynchronously { get { return true; } }
            public bool IsCompleted { get { return true; } }
        }

        public IAsyncResult BeginQueueSmartcardUpload(QueueUploadRequest request, AsyncCallback callback, object asyncState) { return Done(QueueSmartcardUpload(request), callback, asyncState); }
        public QueueUploadResult EndQueueSmartcardUpload(IAsyncResult result) { return End<QueueUploadResult>(result); }
        public IAsyncResult BeginQueueVuUpload(QueueUploadRequest request, AsyncCallback callback, object asyncState) { return Done(QueueVuUpload(request), callback, asyncState); }
        public QueueUploadResult EndQueueVuUpload(IAsyncResult result) { return End<QueueUploadResult>(result); }
        public IAsyncResult BeginAuthenticateUser(AuthenticateUserRequest request, AsyncCallback callback, object asyncState) { return Done(AuthenticateUser(request), callback, asyncState); }
        public AuthenticateUserResult EndAuthenticateUser(IAsyncResult result) { return End<AuthenticateUserResult>(result); }
        public IAsyncResult BeginGetJourneyTypeForDepot(GetJourneyTypeForDepotRequest request, AsyncCallback callback, object asyncState) { return Done(GetJourneyTypeForDepot(request), callback, asyncState); }
        public GetJourneyTypeForDepotResult EndGetJourneyTypeForDepot(IAsyncResult result) { return End<GetJourneyTypeForDepotResult>(result); }
        public IAsyncResult BeginCheckConnection(CheckConnectionRequest request, AsyncCallback callback, object asyncState) { return Done(CheckConnection(request), callback, asyncState); }
        public CheckConnectionResult EndCheckConnection(IAsyncResult result) { return End<CheckConnectionResult>(result); }
        public IAsyncResult BeginGetUnknownVehicles(GetUnknownVehiclesRequest request, AsyncCallback callback, object asyncState) { return Done(GetUnknownVehicles(request), callback, asyncState); }
        public GetUnknownVehiclesResult EndGetUnknownVehicles(IAsyncResult result) { return End<GetUnknownVehiclesResult>(result); }
        public IAsyncResult BeginGetLatestChartDateForDriver(GetLatestChartDateForDriverRequest request, AsyncCallback callback, object asyncState) { return Done(GetLatestChartDateForDriver(request), callback, asyncState); }
        public GetLatestChartDateForDriverResult EndGetLatestChartDateForDriver(IAsyncResult result) { return End<GetLatestChartDateForDriverResult>(result); }
        public IAsyncResult BeginGetDriverAlertList(GetDriverAlertListRequest request, AsyncCallback callback, object asyncState) { return Done(GetDriverAlertList(request), callback, asyncState); }
        public GetDriverAlertListResult EndGetDriverAlertList(IAsyncResult result) { return End<GetDriverAlertListResult>(result); }
        public IAsyncResult BeginGetDriverData(GetDriverDataRequest request, AsyncCallback callback, object asyncState) { return Done(GetDriverData(request), callback, asyncState); }
        public GetDriverDataResult EndGetDriverData(IAsyncResult result) { return End<GetDriverDataResult>(result); }
        public IAsyncResult BeginGetIsNewDriver(GetIsNewDriverRequest request, AsyncCallback callback, object asyncState) { return Done(GetIsNewDriver(request), callback, asyncState); }
        public GetIsNewDriverResult EndGetIsNewDriver(IAsyncResult result) { return End<GetIsNewDriverResult>(result); }
        public IAsyncResult BeginGetAnalysisDataForDebug(GetDriverDataRequest request, AsyncCallback callback, object asyncState) { return Done(GetAnalysisDataForDebug(request), callback, asyncState); }
        public GetAnalysisDataForDebugResult EndGetAnalysisDataForDebug(IAsyncResult result) { return End<GetAnalysisDataForDebugResult>(result); }
        public IAsyncResult BeginAcknowledgeMessage(AcknowledgeMessageRequest request, AsyncCallback callback, object asyncState) { return Done(AcknowledgeMessage(request), callback, asyncState); }
        public AcknowledgeMessageResult EndAcknowledgeMessage(IAsyncResult result) { return End<AcknowledgeMessageResult>(result); }
        public IAsyncResult BeginGetMessages(GetMessagesRequest request, AsyncCallback callback, object asyncState) { return Done(GetMessages(request), callback, asyncState); }
        public GetMessagesResult EndGetMessages(IAsyncResult result) { return End<GetMessagesResult>(result); }
    }
}
