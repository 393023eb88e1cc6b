using System;

namespace Valvatec.TransportPortal
{
    /// <summary>
    /// Root of the transport portal's own exceptions; serializable so that they cross
    /// serialisation boundaries.
    /// </summary>
    [Serializable]
    public class BaseException : Exception
    {
        public BaseException()
        {
        }

        public BaseException(string msg)
        : base(msg)
        {
        }

        public BaseException(string msg, Exception innerException)
        : base(msg, innerException)
        {
        }
    }
}
