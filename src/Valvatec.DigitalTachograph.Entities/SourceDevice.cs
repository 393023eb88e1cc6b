using System;
using Valvatec.DigitalTachograph.Entities.Generation;

namespace Valvatec.DigitalTachograph.Entities
{
	/// <summary>
	/// A place tachograph files come from (card reader, VU drive, digivu device, a file). It reads
	/// elementary files on request and reports its state through events.
	/// </summary>
	public abstract class SourceDevice : IDisposable
	{
		protected bool mStarted;

		public bool Started
		{
			get { return mStarted; }
		}

		public DedicatedFile MasterFile { get; set; }

		public event EventHandler DeviceStarted;
		public event EventHandler DeviceStopped;
		public event EventHandler DeviceInserted;
		public event EventHandler DeviceRemoved;
		public event SourceDeviceExceptionEventHandler DeviceException;
		public event DeviceReadCompleteEventHandler DeviceReadComplete;
		public event FileReadProgressEventHandler FileReadProgress;
		public event FileReadCompleteEventHandler FileReadComplete;

		public abstract bool StartSourceDevice();

		public abstract void StopSourceDevice();

		public abstract DigitalFile Read();

		public abstract DigitalFile ReadNoActivity();

		/// <summary>
		/// Fills the file's Contents (and signature) from the device; false when the device has no
		/// such file.
		/// </summary>
		public abstract bool ReadFile(ElementaryFile pAppFile);

		public virtual void SourceDeviceInfoChanged()
		{
		}

		public virtual GenerationEnum CardGeneration()
		{
			return GenerationEnum.GenerationOne;
		}

		public virtual TachoFileType GetFileType()
		{
			return TachoFileType.Unknown;
		}

		protected virtual void OnDeviceStarted(EventArgs e)
		{
			DeviceStarted?.Invoke(this, e ?? EventArgs.Empty);
		}

		protected virtual void OnDeviceStopped(EventArgs e)
		{
			DeviceStopped?.Invoke(this, e ?? EventArgs.Empty);
		}

		protected virtual void OnDeviceInserted(EventArgs e)
		{
			DeviceInserted?.Invoke(this, e ?? EventArgs.Empty);
		}

		protected virtual void OnDeviceRemoved(EventArgs e)
		{
			DeviceRemoved?.Invoke(this, e ?? EventArgs.Empty);
		}

		protected virtual void OnDeviceException(SourceDeviceExceptionEventArgs e)
		{
			DeviceException?.Invoke(this, e);
		}

		protected virtual void OnDeviceReadComplete(DeviceReadCompleteEventArgs e)
		{
			DeviceReadComplete?.Invoke(this, e);
		}

		protected virtual void OnFileReadProgress(FileReadProgressEventArgs e)
		{
			FileReadProgress?.Invoke(this, e);
		}

		protected virtual void OnFileReadComplete(FileReadCompleteEventArgs e)
		{
			FileReadComplete?.Invoke(this, e);
		}

		/// <summary>A disposed device is no longer started.</summary>
		public virtual void Dispose()
		{
			mStarted = false;
		}
	}
}
