/*
 * Signals a failure to obtain a resource from a satellite assembly. Its constructors only forward
 * an optional message and inner exception to BaseException and add no state of their own.
 */
using System;

namespace Valvatec.Core.Exceptions
{
    [Serializable]
    public class CouldNotGetResourceFromSatelliteAssemblyException : Valvatec.TransportPortal.BaseException
    {
        public CouldNotGetResourceFromSatelliteAssemblyException()
        {
        }

        public CouldNotGetResourceFromSatelliteAssemblyException(string msg)
        :base(msg)
        {
        }

        public CouldNotGetResourceFromSatelliteAssemblyException(string msg, Exception innerException)
        :base(msg,innerException)
        {
        }

    }
}
