/*
 * Declares two event delegate types; the first passes handlers a GetIsNewDriverResult directly
 * instead of an EventArgs subclass.
 */
namespace Valvatec.SmartanalysisD.UploadClient.Library
{
	using System.Diagnostics.CodeAnalysis;
	using Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf;
	
	public delegate void GetIsNewDriverAsyncCompleteEventHandler(object sender, GetIsNewDriverResult result);
    public delegate void LocationChangedEventHandler(object sender, LocationChangedEventArgs e);
}
