using System;
using System.Collections.Generic;
using System.Text;
using System.Linq;
using Valvatec.Smartanalysis.Dtco.BusinessObjects.ReadOnly;
using Valvatec.SmartanalysisD.UploadClient.Library.Properties;
using Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf;



namespace Valvatec.SmartanalysisD.UploadClient.Library
{
    /// <summary>
    /// Static class containing utility methods and properties
    /// </summary>
    public static class Utilities
    {                

        public static DateTime GetFixedWeekStart(DateTime pDateTime)
        {
            // DayOfWeek counts Sunday as 0, so Sunday steps back six days to reach the Monday of
            // the week it ends. Other days step back (day - 1), e.g. Wednesday (3) goes back 2
            // days to Monday. The time of day is dropped and the result is always midnight on a
            // Monday.
            if (pDateTime.DayOfWeek == DayOfWeek.Sunday)
                return new DateTime(pDateTime.Year, pDateTime.Month, pDateTime.Day, 0, 0, 0).AddDays(-6);
            else
                return new DateTime(pDateTime.Year, pDateTime.Month, pDateTime.Day, 0, 0, 0).AddDays(-1 * ((int)(pDateTime.DayOfWeek) - 1));
        }

        public static string GetMinsAsHoursAndMins(int pMins)
        {

            StringBuilder sb = new StringBuilder();

            // Integer division truncates toward zero, so 135 minutes gives 2 and 15, formatted as
            // "02h15". Hours above 99 widen past two digits, and negative input yields a minus
            // sign in each part.
            int hr = pMins / 60;
            int min = pMins % 60;

            sb.Append(hr.ToString("00"));
            sb.Append("h");
            sb.Append(min.ToString("00"));


            return sb.ToString();

        }


        /// <summary>
        /// Gets the lookup list of journey types
        /// </summary>
        /// <returns></returns>
        public static Dictionary<int, string> GetJourneyTypeValueList()
        {


            // Keys 0 to 4 are the integer journey types; TachoRecordInfo carries these values in
            // _journeyType.
            return new Dictionary<int, string> { {0, Resources.LABEL_GOODS_VEHICLE_EC},
                                                {1, Resources.LABEL_GOODS_VEHICLE_DOMESTIC},
                                                {2, Resources.LABEL_PCV_SERVICES},
                                                {3, Resources.LABEL_PCV_NON_REG_SERVICES},
                                                {4, Resources.LABEL_NI_GOODS_VEHICLE}};
        }

        /// <summary>
        /// Translates the message type into a recognisable string
        /// </summary>
        /// <param name="pWorkingPeriodMessageTypeId">Identifier od the message type</param>
        /// <returns></returns>
        public static string GetWorkingPeriodMessageType(int pWorkingPeriodMessageTypeId)
        {

            // There is no case for 1005, so it falls through to the unknown label along with any
            // other unlisted identifier.
            switch (pWorkingPeriodMessageTypeId)
            {
                case 1000:
                    return Resources.LABEL_MESSAGETYPE1000;
                case 1001:
                    return Resources.LABEL_MESSAGETYPE1001;
                case 1002:
                    return Resources.LABEL_MESSAGETYPE1002;
                case 1003:
                    return Resources.LABEL_MESSAGETYPE1003;
                case 1004:
                    return Resources.LABEL_MESSAGETYPE1004;
                case 1006:
                    return Resources.LABEL_MESSAGETYPE1006;
                case 1007:
                    return Resources.LABEL_MESSAGETYPE1007;
                default:
                    return Resources.LABEL_MESSAGETYPEUNKNOWN;
            }

        }

        /// <summary>
        /// Copies the first (X) number of items from one array to a new one of fixed size
        /// </summary>
        /// <param name="pSourceArray">Source array</param>
        /// <param name="pStartIndex">Starting index</param>
        /// <param name="pItemsToCopy">Number of items</param>
        /// <returns></returns>
        public static byte[] ArrayCopyTo(byte[] pSourceArray, int pStartIndex, int pItemsToCopy)
        {
            if (pItemsToCopy == 0)
                return new byte[0];

            // Because of this check an empty source throws for any non-zero count, while a zero
            // count returns an empty array even for an out-of-range start.
            if (pStartIndex > pSourceArray.Length - 1)
                throw new ArgumentOutOfRangeException("pStartIndex", pStartIndex, "Parameter value out of range of the array");

            // Start plus count must not exceed the length, e.g. start 8 and count 4 on a 10-byte
            // source throws. A negative start or count is passed to Buffer.BlockCopy, which throws
            // its own exception.
            if ((pStartIndex + pItemsToCopy) > pSourceArray.Length)
                throw new ArgumentOutOfRangeException("pItemsToCopy", pItemsToCopy, "Parameter value out of range of the array");

            var returnArray = new byte[pItemsToCopy];

            // Can use Array.Copy instead but this is faster
            Buffer.BlockCopy(pSourceArray, pStartIndex, returnArray, 0, pItemsToCopy);

            return returnArray;

        }

        /// <summary>
        /// Converts a collection of TachoRecords to an array of TachoRecordInfo
        /// </summary>
        /// <param name="tachoRecords"></param>
        /// <returns></returns>
        public static TachoRecordInfo[] GetTachoRecordInfoArray(TachoRecords tachoRecords)
        {
            if (tachoRecords == null)
                return new TachoRecordInfo[] { };



            // The array is sized from Count before enumeration, so the collection must not change
            // while it is being copied.
            var tachoRecordInfoArray = new TachoRecordInfo[tachoRecords.Count];

            int i = 0;
            foreach (TachoRecord tr in tachoRecords)
            {
                // StartTime and EndTime must have values and JourneyType must parse as an integer;
                // otherwise the record throws and no array is returned.
                tachoRecordInfoArray[i++] = new TachoRecordInfo() { _startTimeUtc = tr.StartTime.Value,
                                                                    _finishTimeUtc = tr.EndTime.Value,
                                                                    _vehicleReg = tr.Registration,
                                                                    _journeyType = int.Parse(tr.JourneyType) };
            }


            return tachoRecordInfoArray;
        }

        /// <summary>
        /// Gets the error message to be written in RemoteExceptionLogging
        /// </summary>
        /// <param name="userId">User ID</param>
        /// <param name="userName">Username</param>
        /// <param name="depotId">Depot ID</param>
        /// <param name="depotName">Depot Name</param>
        /// <param name="exception">The exception being logged</param>
        /// <param name="message">The message being logged</param>
        /// <returns></returns>
        public static string GetRemoteExceptionMessage(int userId,  string userName,  int depotId,  string depotName,  Exception exception,  string message)
        {

            // exception is dereferenced without a null check, so callers must pass a non-null
            // exception; a null message is shown as "<no message>" instead.
            return String.Format("{0}{1}{2}{3}{4}{5}{6}", $"Smartanalysis User Details [UserId: {userId}; Username: {userName}]",
                                                                Environment.NewLine,
                                                                $"Depot Details [DepotId: {depotId}; Depot name: {depotName}]",
                                                                Environment.NewLine,
                                                                $"Message: [{message ?? "<no message>"}]",
                                                                Environment.NewLine,
                                                                $"Exception details [{exception.ToString()}]");
        }



    }


  
}
