using System;

namespace Valnenix.digiDevice
{
    /// <summary>
    /// Provides methods for working with values related to the ECDSA algorithm.
    /// </summary>
    internal sealed class ECDSAHelper
    {
        /// <summary>
        /// Gets the hash algorithm that is used for computing the hash value of the data in the file in which the ECDSA signature is stored decorated with the specified ECDSA domain parameter values.
        /// </summary>
        /// <param name="domainParameters">The string representation of the object identifier of the ECDSA algorithm decoration.</param>
        /// <returns>The hash algorithm used for computing the hash value of the data in the file in which the ECDSA signature is stored.</returns>
        /// <exception cref="ArgumentException">Invalid <paramref name="domainParameters"/> is specified.</exception>
        public static string GetSignatureHashAlgorithm(string domainParameters)
        {
            // These are the curve object identifiers: the Brainpool 256-, 384- and 512-bit curves,
            // followed by NIST P-256, P-384 and P-521. The hash size follows the curve size.
            switch (domainParameters)
            {
                case "1.3.36.3.3.2.8.1.1.7":
                    return "SHA-256withECDSA";

                case "1.3.36.3.3.2.8.1.1.11":
                    return "SHA-384withECDSA";

                case "1.3.36.3.3.2.8.1.1.13":
                    return "SHA-512withECDSA";

                case "1.2.840.10045.3.1.7":
                    return "SHA-256withECDSA";

                case "1.3.132.0.34":
                    return "SHA-384withECDSA";

                case "1.3.132.0.35":
                    return "SHA-512withECDSA";

                default:
                    // Any other identifier, including null, ends in ArgumentException.
                    throw new ArgumentException(String.Format("Invalid value of {0}.", domainParameters, "domainParameters"));
            }
        }

        /// <summary>
        /// Gets the length in bytes of the ECDSA signature of the file.
        /// </summary>
        /// <param name="domainParameters">The string representation of the object identifier of the ECDSA algorithm decoration.</param>
        /// <returns>The length in bytes of the ECDSA signature of the file.</returns>
        public static int GetSignatureLength(string domainParameters)
        {
            // A signature is r followed by s, each the size of the curve order. For example, P-256
            // gives 2 × 32 = 64 bytes. P-521 rounds up to 66 bytes per value, which gives 132
            // bytes, while Brainpool 512 gives 128.
            switch (domainParameters)
            {
                case "1.3.36.3.3.2.8.1.1.7":
                    return 64;

                case "1.3.36.3.3.2.8.1.1.11":
                    return 96;

                case "1.3.36.3.3.2.8.1.1.13":
                    return 128;

                case "1.2.840.10045.3.1.7":
                    return 64;

                case "1.3.132.0.34":
                    return 96;

                case "1.3.132.0.35":
                    return 132;

                default:
                    throw new ArgumentException(String.Format("Invalid value of {0}.", domainParameters, "domainParameters"));
            }
        }
    }
}
