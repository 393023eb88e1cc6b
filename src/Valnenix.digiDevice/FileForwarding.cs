using System;
using Valnenix.System;

namespace Valnenix.digiDevice
{
    /// <summary>
    /// DD100 cihazı için Dosya Yönlendirme parametrelerinin özelliklerini tutar.
    /// </summary>
    public class FileForwarding
    {
        #region Sınıflar, enumeratörler ve yapılar

        /// <summary>
        /// FileForwarding sınıfının bir parametresi.
        /// </summary>
        public class Parameter : ICloneable
        {
            /// <summary>
            /// Girişin adı.
            /// </summary>
            public ushort Name
            {
                get;
                set;
            }
            /// <summary>
            /// Parametrenin veri tipi.
            /// </summary>
            public Datatypes Datatype
            {
                get;
                set;
            }
            /// <summary>
            /// Parametrenin değeri.
            /// </summary>
            public string Value
            {
                get;
                set;
            }

            /// <summary>
            /// Nesnenin bir kopyasını oluşturur.
            /// </summary>
            public Parameter Clone()
            {
                return (Parameter)MemberwiseClone();
            }
            object ICloneable.Clone()
            {
                return MemberwiseClone();
            }
        }

        /// <summary>
        /// FileForwarding parametrelerinin veri tipi.
        /// </summary>
        public enum Datatypes
        {
            /// <summary>
            /// Dosyanın yönlendirileceği URL.
            /// </summary>
            URL = 0,
            /// <summary>
            /// Alfanumerik bir sorgu
            /// </summary>
            Alphanumeric = 1,
            /// <summary>
            /// E-posta adresi.
            /// </summary>
            EmailAddress = 2,
            /// <summary>
            /// Sayısal bir sorgu
            /// </summary>
            Numeric = 3
        }

        /// <summary>
        /// Dosya Yönlendirme parametrelerinin listesi.
        /// </summary>
        public class Parameters
        {
            private Parameter[] list;

            /// <summary>
            /// Verilen değerlerle Parameters sınıfının yeni bir örneğini başlatır.
            /// </summary>
            /// <param name="count">Parametre sayısı.</param>
            public Parameters(byte count)
            {
                this.list = new Parameter[count];

                for (byte i = 0; i < count; i++)
                {
                    this.list[i] = new Parameter();
                }
            }

            /// <summary>
            /// Belirtilen Index değerine karşılık gelen parametreyi döndürür ya da ayarlar.
            /// </summary>
            public Parameter this[byte index]
            {
                get
                {
                    return list[index];
                }
                set
                {
                    list[index] = value;
                }
            }

            /// <summary>
            /// Dizideki eleman sayısını Alır.
            /// </summary>
            public int Length
            {
                get
                {
                    return list.Length;
                }
            }
        }
        #endregion

        /// <summary>
        /// FileForwarding sınıfının yeni bir örneğini boş olarak oluşturur.
        /// </summary>
        public FileForwarding()
        {
            this.ForwardingType = null;
            this.FileForwardingParameters = new Parameters(0);
        }

        /// <summary>
        /// Verilen bayt dizisiyle FileForwarding sınıfının yeni bir örneğini başlatır.
        /// </summary>
        /// <param name="data">FileForwarding sınıfının yeni bir örneği için oluşturması gereken bayt dizisi.</param>
        internal FileForwarding(byte[] data)
        {
            // A first byte of 0 or 255 means no forwarding is set (blank or erased). The result is
            // an empty instance, as with the public constructor.
            if (data[0] == 0 || data[0] == 255)
            {
                this.ForwardingType = null;
                this.FileForwardingParameters = new Parameters(0);
                return;
            }

            try
            {
                // Layout: IA5 type name in bytes 0–19, parameter count at byte 32, then 4 bytes
                // per parameter from byte 64 (Name at 64+4i, Datatype at 66+4i). Example:
                // parameter 2 has Name at 72 and Datatype at 74.
                this.ForwardingType = ByteArray.ToIA5String(data, 0, 20);
                this.FileForwardingParameters = new Parameters(data[32]);

                for (byte i = 0; i < FileForwardingParameters.Length; i++)
                {
                    FileForwardingParameters[i].Name = ByteArray.ToUInt16(data, 64 + i * 4);
                    // Values outside 0–3 are cast unchecked and stay as undefined Datatypes
                    // values.
                    FileForwardingParameters[i].Datatype = (Datatypes)ByteArray.ToUInt16(data, 66 + i * 4);
                }
            }
            catch (global::System.IndexOutOfRangeException)
            {
                this.ForwardingType = null;
                this.FileForwardingParameters = new Parameters(0);
            }
        }

        /// <summary>
        /// Dosya Yönlendirme
        /// </summary>
        public string ForwardingType
        {
            get;
            set;
        }
        /// <summary>
        /// Yönlendirme Parametleri
        /// </summary>
        public Parameters FileForwardingParameters
        {
            get;
            set;
        }

        /// <summary>
        /// FileForwarding değerlerini tutan bir bayt dizisi döndürür.
        /// </summary>
        /// <returns>FileForwarding değerlerini tutan bir bayt dizisi.</returns>
        internal byte[] ToBytes()
        {
            // The block is fixed at 96 bytes, so only 8 parameters fit (64 + 8×4 = 96). A type
            // name that is null or empty gives all zeros, which the parsing constructor reads back
            // as empty.
            ByteArray data = new ByteArray(96);

            if (!String.IsNullOrEmpty(this.ForwardingType))
            {
                data.SetRange(0, ByteArray.FromIA5String(this.ForwardingType));
                data[32] = (byte)this.FileForwardingParameters.Length;

                for (byte i = 0; i < this.FileForwardingParameters.Length; i++)
                {
                    data.SetRange(64 + i * 4, ByteArray.FromUInt16(this.FileForwardingParameters[i].Name));
                    data.SetRange(66 + i * 4, ByteArray.FromUInt16((ushort)this.FileForwardingParameters[i].Datatype));
                }
            }

            return data.ToBytes();
        }
    }
}
