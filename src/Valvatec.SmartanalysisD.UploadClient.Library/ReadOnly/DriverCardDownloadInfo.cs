/*
 * Wraps one parsed driver card download and the analysis data derived from it. Assigning
 * DriverCardMasterFile rebuilds DailyRecords from the card's activity file, unless default
 * population was turned off. If any day has activity changes, it then builds DriverShifts from the
 * first to the last active date and TachoRecords from those shifts. The static factories set the
 * master file inside an object initializer and copy the holder's names and card number from it.
 * GetDriverIdentification separately reads just the card number from raw bytes.
 */
using System;
using System.Linq;
using Valvatec.DigitalTachograph.Entities;
using Valvatec.Smartanalysis.Dtco.BusinessObjects;
using Valvatec.Smartanalysis.Dtco.BusinessObjects.ReadOnly;
using Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf;
using Valvatec.SmartanalysisD.UploadClient.Library.Properties;


namespace Valvatec.SmartanalysisD.UploadClient.Library.ReadOnly
{



	public class DriverCardDownloadInfo : IDownloadInfo
	{
		private DateTime _driverLatestDigitalChartDate = DateTime.MinValue;
		private string _originalFilename = string.Empty;
		private string _cardHolderFirstNames = string.Empty;
		private string _cardHolderSurname = string.Empty;
		private string _cardNumber = string.Empty;
		private DriverActivityDataFile _driverCardActivityFile;
		private G2_DriverActivityDataFile _g2DriverCardActivityFile;
		private DriverCardMasterFile _driverCardMasterFile;
		private TachoRecords _tachoRecords;
		private TachoRecords _filteredTachoRecords;
		private DriverShifts _driverShifts;
		private DailyRecords _dailyRecords;
		private string[] _unknownVehicles;
		private bool _isAgencyDriver;
		private bool _isNewDriver;
		private bool _mandateSelectShifts;
		/// <summary>
		/// The DriverCardMasterFile setter reads this flag, so it must be set before that property
		/// is assigned; that is why the five-argument factory lists it first in its initializer.
		/// </summary>
		private Boolean _populateDefaultData = true;

		private DriverCardAnalysisInfo _analysisInfo;


		public DateTime DownloadTimestampUtc { get; set; }

		public int DownloadDepotId { get; set; }

		public int BureauId { get; set; }

		public bool CreateCompleteFixedWeek { get; set; }

		public DriverActivityDataFile DriverCardActivityFile
		{
			get
			{
				return _driverCardActivityFile;
			}
			set
			{
				_driverCardActivityFile = value;
				// Assigning the activity file replaces DailyRecords, using the same arguments
				// PopulateDefaultRecords uses, but shifts and tacho records are not rebuilt.
				this.DailyRecords = DailyRecords.NewDailyRecords(value, true);
			}
		}

		public G2_DriverActivityDataFile G2_DriverCardActivityFile
		{
			get
			{
				return _g2DriverCardActivityFile;
			}
			set
			{
				_g2DriverCardActivityFile = value;
			}
		}

		public DriverCardMasterFile DriverCardMasterFile
		{
			get
			{
				return _driverCardMasterFile;
			}
			set
			{
				_driverCardMasterFile = value;
				// Reassigning the master file later repeats the population and replaces
				// DailyRecords. DriverShifts and TachoRecords are replaced only when there are
				// active dates; with none, the previous shifts and tacho records stay.
				if (_populateDefaultData)
				{
					PopulateDefaultRecords();
				}
			}
		}

		public string OriginalFilename
		{
			get
			{
				return _originalFilename;
			}
			set
			{
				_originalFilename = value;
			}
		}

		public string FileType
		{
			get
			{
				return Resources.LABEL_FILETYPE_DRIVERCARD;
			}
		}

		public string CardHolderFirstNames
		{
			get
			{
				return _cardHolderFirstNames;
			}
		}

		public string CardHolderSurname
		{
			get
			{
				return _cardHolderSurname;
			}
		}

		public string CardNumber
		{
			get
			{
				return _cardNumber;
			}
		}

		public TachoRecords TachoRecords
		{
			get
			{
				return _tachoRecords;
			}
			set
			{
				_tachoRecords = value;
			}
		}

		public TachoRecords FilteredTachoRecords
		{
			get
			{
				return _filteredTachoRecords;
			}
			set
			{
				_filteredTachoRecords = value;
			}
		}

		public DriverShifts DriverShifts
		{
			get
			{
				return _driverShifts;
			}
			set
			{
				_driverShifts = value;
			}
		}

		public DailyRecords DailyRecords
		{
			get
			{
				return _dailyRecords;
			}
			set
			{
				_dailyRecords = value;
			}
		}

		public AnalysisMessage[] AnalysisMessages
		{
			get
			{
				if (_analysisInfo == null)
					return null;

				return _analysisInfo.AnalysisMessages;
			}
		}

		public DriverCardAnalysisInfo DriverCardAnalysisInfo
		{
			get
			{
				return _analysisInfo;
			}
			set
			{
				_analysisInfo = value;
			}
		}

		public string[] UnknownVehicles
		{
			get
			{
				// Returns a new empty array instead of null, so callers can enumerate without a
				// null check.
				if (_unknownVehicles == null)
					return new string[] { };

				return _unknownVehicles;
			}
			set
			{
				_unknownVehicles = value;
			}
		}

		public DateTime DriverLatestDigitalChartDate
		{
			get
			{
				return _driverLatestDigitalChartDate;
			}
			set
			{
				_driverLatestDigitalChartDate = value;
			}
		}

		public bool IsAgencyDriver
		{
			get
			{
				return _isAgencyDriver;
			}
			set
			{
				_isAgencyDriver = value;
			}
		}

		public bool IsNewDriver
		{
			get
			{
				return _isNewDriver;
			}
			set
			{
				_isNewDriver = value;
			}
		}

		public bool MandateSelectShifts
		{
			get
			{
				return _mandateSelectShifts;
			}
			set
			{
				_mandateSelectShifts = value;
			}
		}

		public DateTime[] AllDates
		{
			get
			{
				if (_dailyRecords == null)
					return new DateTime[] { };

				// Only days with ActivityChangeInfos count; times are dropped and duplicates
				// removed, keeping first-seen order. Records on 3 March 08:00 and 3 March 17:00,
				// plus 4 March with null ActivityChangeInfos, give just 3 March.
				return _dailyRecords.Where(d => d.ActivityChangeInfos != null).Select(d => d.ActivityRecordDate.Date).Distinct().ToArray();
			}
		}

		public bool IsValidActivityData
		{
			get
			{
				// True when either source of activity is present; an instance made from names only
				// has neither and gives false.
				return DriverCardMasterFile != null || DailyRecords != null;
			}
		}

		/// <summary>
		/// driverCardMasterFile must not be null, because the initializer reads its holder names
		/// and card number after assigning it. _populateDefaultData keeps its default of true here,
		/// so the setter always builds the default records.
		/// </summary>
		public static DriverCardDownloadInfo NewCardDownloadInfo(DriverCardMasterFile driverCardMasterFile, string originalFilename, int downloadDepotId, int bureauId)
		{
			return new DriverCardDownloadInfo()
			{
				DownloadTimestampUtc = DateTime.UtcNow,
				DownloadDepotId = downloadDepotId,
				BureauId = bureauId,
				DriverCardMasterFile = driverCardMasterFile,
				_originalFilename = originalFilename,
				_cardHolderFirstNames = driverCardMasterFile.DriverCardHolderFirstnames,
				_cardHolderSurname = driverCardMasterFile.DriverCardHolderSurname,
				_cardNumber = driverCardMasterFile.DriverCardNumber
			};
		}

		/// <summary>
		/// Delegates with an empty original filename.
		/// </summary>
		public static DriverCardDownloadInfo NewCardDownloadInfo(DriverCardMasterFile driverCardMasterFile, int downloadDepotId, int bureauId)
		{
			return NewCardDownloadInfo(driverCardMasterFile, string.Empty, downloadDepotId, bureauId);
		}

		/// <summary>
		/// Creates an instance with holder details only. With no master file, no records are built,
		/// the timestamp and ids stay at their defaults, and IsValidActivityData is false.
		/// </summary>
		public static DriverCardDownloadInfo NewCardDownloadInfo(string cardHolderFirstNames, string cardHolderSurname, string cardNumber)
		{
			return new DriverCardDownloadInfo()
			{
				_cardHolderFirstNames = cardHolderFirstNames,
				_cardHolderSurname = cardHolderSurname,
				_cardNumber = cardNumber
			};
		}


		/// <summary>
		/// Initializers run in the order written, so _populateDefaultData is in place before
		/// DriverCardMasterFile triggers the setter. Moved below it, the flag would have no effect
		/// on this call.
		/// </summary>
		public static DriverCardDownloadInfo NewCardDownloadInfo(DriverCardMasterFile driverCardMasterFile, string originalFilename, int downloadDepotId, int bureauId, Boolean populateDefaultRecords)
		{
			return new DriverCardDownloadInfo()
			{
				_populateDefaultData = populateDefaultRecords,
				DownloadTimestampUtc = DateTime.UtcNow,
				DownloadDepotId = downloadDepotId,
				BureauId = bureauId,
				DriverCardMasterFile = driverCardMasterFile,
				_originalFilename = originalFilename,
				_cardHolderFirstNames = driverCardMasterFile.DriverCardHolderFirstnames,
				_cardHolderSurname = driverCardMasterFile.DriverCardHolderSurname,
				_cardNumber = driverCardMasterFile.DriverCardNumber
			};
		}

		private void PopulateDefaultRecords()
		{
			if (DriverCardMasterFile == null)
				return;

			DriverActivityDataFile file = DriverCardMasterFile.GetDriverActivityDataFile();

			this.DailyRecords = DailyRecords.NewDailyRecords(file, true);

			DateTime[] dates = this.AllDates;
			// Shifts span the first to the last active date. If the card has no activity days,
			// no shifts or tacho records are built.
			if (dates.Length == 0)
				return;
			// dates.First() and dates.Last() are taken in the order AllDates returns, which
			// follows the order of DailyRecords.
			this.DriverShifts = DriverShifts.GetDriverShiftsWithChildrenNew(this.DriverCardMasterFile, dates.First(), dates.Last());
			this.TachoRecords = TachoRecords.NewTachoRecords(this.DriverShifts);
		}



		/// <summary>
		/// Returns an empty string for null or empty input. Otherwise it reads only the driver card
		/// identification file from the bytes and returns the DriverIdentification part of its card
		/// number. Any exception from reading is rethrown unchanged.
		/// </summary>
		public static string GetDriverIdentification(byte[] pContents)
		{
			string retVal = "";

			try
			{
				if (pContents == null || pContents.Length == 0)
				{
					return string.Empty;
				}

				using (var reader = new DigitalTachoCardFileReader())
				{
					reader.SourceDeviceInfo = new DigitalTachoFileReaderSourceDeviceInfo()
					{
						ContentsBuffer = pContents,
					};


					DriverCardIdentificationFile driverCardIdentificationFile = new DriverCardIdentificationFile();
					reader.ReadFile(driverCardIdentificationFile);


					DriverCardIdentification driverCardIdentification = driverCardIdentificationFile.DriverCardIdentification;
					DriverCardHolderIdentification driverCardHolderIdentification = driverCardIdentificationFile.DriverCardHolderIdentification;


					retVal = driverCardIdentification.CardNumber.DriverIdentification;

				}
			}
			catch (Exception ex)
			{
				throw;
			}


			return retVal;
		}
	}
}
