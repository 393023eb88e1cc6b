// Stand-in for Valnenix.System.StringHelper and TachographEncoding: string cutting and the code pages
// of the tachograph standard (1-16 ISO/IEC 8859-n, 80 KOI8-R, 85 KOI8-U).
using System.Text;

namespace Valnenix.System
{
    public static class StringHelper
    {
        public static string Left(string text, int length)
        {
            return text.Length <= length ? text : text.Substring(0, length);
        }
    }

    public static class TachographEncoding
    {
        /// <summary>Code pages this runtime lacks, and 0 or 255 (no code page), read as ISO/IEC 8859-1.</summary>
        public static Encoding GetEncoding(int codePage)
        {
            string name = codePage >= 1 && codePage <= 16 ? "iso-8859-" + codePage : codePage == 80 ? "koi8-r" : codePage == 85 ? "koi8-u" : "iso-8859-1";
            try
            {
                return Encoding.GetEncoding(name);
            }
            catch (global::System.ArgumentException)
            {
                return Encoding.GetEncoding("iso-8859-1");
            }
        }
    }
}
