/*
 * Handler signature for a locked user account, taking plain EventArgs with no extra data.
 */
namespace Valvatec.SmartanalysisD.UploadClient.Library {
  using System;

  public delegate void UserAccountLockedEventHandler(object sender, EventArgs e);
}
