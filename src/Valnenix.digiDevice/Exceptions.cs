using System;

namespace Valnenix.digiDevice
{
	/// <summary>
	/// Base of the errors of the digiDevice library.
	/// </summary>
	public class DigiDeviceException : Exception
	{
		public DigiDeviceException()
		{
		}

		public DigiDeviceException(string message)
			: base(message)
		{
		}

		public DigiDeviceException(string message, Exception innerException)
			: base(message, innerException)
		{
		}
	}

	/// <summary>
	/// The device answered a command with an error acknowledge.
	/// </summary>
	public class AcknowledgeErrorException : DigiDeviceException
	{
		public AcknowledgeErrorException(byte instruction, byte errorCode, string message)
			: base(message)
		{
			Instruction = instruction;
			ErrorCode = errorCode;
		}

		public byte Instruction { get; private set; }
		public byte ErrorCode { get; private set; }
	}

	/// <summary>
	/// The device failed to process a command, or a frame was malformed.
	/// </summary>
	public class AcknowledgeFailureException : DigiDeviceException
	{
	}

	/// <summary>
	/// A frame arrived with a wrong checksum: the device's reply, or the command as the device saw it.
	/// </summary>
	public class ChecksumFailureException : DigiDeviceException
	{
	}

	public class AcknowledgeTimeoutException : DigiDeviceException
	{
	}

	public class FileSystemUnknownException : DigiDeviceException
	{
	}

	public class FirmwareFileException : DigiDeviceException
	{
		public FirmwareFileException(string message)
			: base(message)
		{
		}
	}

	public class FileSizeExceededException : DigiDeviceException
	{
	}

	public class MemoryFullException : DigiDeviceException
	{
		public MemoryFullException(int available, int length)
		{
			Available = available;
			Length = length;
		}

		public int Available { get; private set; }
		public int Length { get; private set; }
	}

	public class ConnectionClosedException : DigiDeviceException
	{
	}

	public class CardRemovedException : DigiDeviceException
	{
	}

	public class SmartCardException : DigiDeviceException
	{
		public SmartCardException(string message)
			: base(message)
		{
		}
	}

	public class CardReadingException : DigiDeviceException
	{
		public CardReadingException(string message)
			: base(message)
		{
		}
	}

	/// <summary>
	/// The device on the connection does not speak this protocol (yet).
	/// </summary>
	public class ProtocolMismatchException : DigiDeviceException
	{
	}

	public class ConnectFailureException : DigiDeviceException
	{
		public ConnectFailureException(Exception innerException)
			: base(innerException.Message, innerException)
		{
		}
	}

	public class SendFailureException : DigiDeviceException
	{
		public SendFailureException(Exception innerException)
			: base(innerException.Message, innerException)
		{
		}
	}
}
