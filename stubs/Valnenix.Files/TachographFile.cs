// Stand-in for Valnenix.Files: tachograph files as downloaded (card files: tag, length, data; VU files:
// the 0x76 answers of the download), the VU data models read from them and the file names made for them.
using System;
using System.Collections.Generic;
using System.Linq;
using Valnenix.System;

namespace Valnenix.Files
{
    public class TachographException : Exception
    {
        public TachographException(string message)
            : base(message)
        {
        }

        /// <summary>The VU's negative response (0x7F, service, code), when it gave one.</summary>
        public byte[] ErrorCode { get; set; }
    }

    /// <summary>Record types of generation 2 VU data.</summary>
    public enum RecordType : byte
    {
        VuDownloadablePeriod = 0x13,
        VuDownloadActivityData = 0x14
    }

    public class VUDownloadablePeriod
    {
        public TimeReal minDownloadableTime;
        public TimeReal maxDownloadableTime;
    }

    public class VUDownloadActivityData_G1
    {
        public TimeReal downloadingTime;
    }

    public class VUDownloadActivityData_G2
    {
        public TimeReal downloadingTime;
    }

    public class TachographFile
    {
        private readonly byte[] contents;

        public TachographFile(byte[] contents)
        {
            this.contents = contents;
            VehicleUnit = new VehicleUnitData(contents);
        }

        public VehicleUnitData VehicleUnit { get; }

        /// <summary>Whether the file holds a card's files (it starts with the tag of EF ICC).</summary>
        public bool IsCard
        {
            get { return contents.Length > 5 && contents[0] == 0x00 && contents[1] == 0x02; }
        }

        /// <summary>
        /// The file's name from its contents and the download time: a card gives
        /// C_yyyyMMdd_HHmm_surname_cardnumber.DDD, a VU M_yyyyMMdd_HHmm_registration_VIN.DDD, and
        /// a file without them yyyyMMdd_HHmm.DDD; format 1 leaves out the time of day.
        /// </summary>
        public string GetFileName(DateTime downloadDate, int format)
        {
            string date = downloadDate.ToString(format == 1 ? "yyyyMMdd" : "yyyyMMdd_HHmm");
            string[] parts = null;
            if (IsCard)
            {
                byte[] identification = CardFile(0x0520);
                if (identification != null && identification.Length >= 101)
                    parts = new[] { "C", date, ByteArray.ToString(identification, 65, 36), ByteArray.ToIA5String(identification, 1, 16) };
            }
            else if (VehicleUnit.Overview != null)
                parts = new[] { "M", date, ByteArray.ToString(VehicleUnit.Overview, 406, 14), ByteArray.ToIA5String(VehicleUnit.Overview, 388, 17) };
            if (parts == null)
                return date + ".DDD";
            return string.Join("_", parts.Select((p, i) => i < 2 ? p : new string(p.Trim().Select(c => char.IsLetterOrDigit(c) ? c : '-').ToArray()))) + ".DDD";
        }

        /// <summary>The data of a card file's generation 1 elementary file, or null.</summary>
        private byte[] CardFile(ushort fileID)
        {
            for (int i = 0; i + 5 <= contents.Length; )
            {
                int length = ByteArray.ToUInt16(contents, i + 3);
                if (ByteArray.ToUInt16(contents, i) == fileID && contents[i + 2] == 0 && i + 5 + length <= contents.Length)
                    return ByteArray.Subbyte(contents, i + 5, length);
                i += 5 + length;
            }
            return null;
        }
    }

    /// <summary>The VU data of a file: the answers of each transfer (0x76, TREP, data).</summary>
    public class VehicleUnitData
    {
        private readonly byte[] contents;

        internal VehicleUnitData(byte[] contents)
        {
            this.contents = contents;
        }

        /// <summary>Data of the generation 1 overview (TREP 01), or null.</summary>
        internal byte[] Overview
        {
            get { return Block("7601"); }
        }

        private byte[] Block(string trep)
        {
            byte[] tag = ByteArray.FromHexString(trep);
            if (contents.Length < 2 || contents[0] != tag[0] || contents[1] != tag[1])
                return null;
            return ByteArray.Subbyte(contents, 2, contents.Length - 2);
        }

        /// <summary>
        /// A data model from a generation 2 answer: the index-th record of the record array of that
        /// type (record type, record size, number of records, records), or null.
        /// </summary>
        public object GetDataModel(string trep, RecordType recordType, int index)
        {
            byte[] data = Block(trep);
            for (int i = 0; data != null && i + 5 <= data.Length; )
            {
                int size = ByteArray.ToUInt16(data, i + 1), count = ByteArray.ToUInt16(data, i + 3);
                if (data[i] == (byte)recordType && index < count)
                    return Model(recordType, ByteArray.Subbyte(data, i + 5 + index * size, size), false);
                i += 5 + size * count;
            }
            return null;
        }

        /// <summary>
        /// A data model from a generation 1 answer, by the name of its type in the overview.
        /// </summary>
        public object GetDataModel(string trep, string recordType, int index)
        {
            byte[] overview = Block(trep);
            if (overview == null || overview.Length < 437)
                return null;
            RecordType type = (RecordType)Enum.Parse(typeof(RecordType), recordType);
            return Model(type, ByteArray.Subbyte(overview, type == RecordType.VuDownloadablePeriod ? 424 : 433, 8), true);
        }

        private static object Model(RecordType type, byte[] record, bool generation1)
        {
            if (type == RecordType.VuDownloadablePeriod)
                return new VUDownloadablePeriod { minDownloadableTime = ByteArray.ToTimeReal(record, 0), maxDownloadableTime = ByteArray.ToTimeReal(record, 4) };
            if (generation1)
                return new VUDownloadActivityData_G1 { downloadingTime = ByteArray.ToTimeReal(record, 0) };
            return new VUDownloadActivityData_G2 { downloadingTime = ByteArray.ToTimeReal(record, 0) };
        }
    }
}
