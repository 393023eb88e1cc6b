/*
 * Handler signature for an unauthenticated user, taking plain EventArgs with no extra data.
 */
using System;

namespace Valvatec.SmartanalysisD.UploadClient.Library
{
    public delegate void UserNotAuthenticatedEventHandler(object sender, EventArgs e);
}
