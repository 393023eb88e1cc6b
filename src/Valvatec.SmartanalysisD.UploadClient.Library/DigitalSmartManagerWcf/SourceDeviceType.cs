namespace Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf {
  /// <summary>
  /// Where an upload's file was read; QueueUploadRequest.SourceDeviceType carries it as an int.
  /// </summary>
  public enum SourceDeviceType {

    Reader = 1,

    VehicleUnit = 2,
  }
}
