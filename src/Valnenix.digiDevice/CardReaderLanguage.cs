using System.Collections;
using System.ComponentModel;
using System.Globalization;
using System.Text;
using Valnenix.System;

namespace Valnenix.digiDevice
{
    /// <summary>
    /// CardReader için bir dil kodunu tutar.
    /// </summary>
    public class CardReaderLanguage
    {
        /// <summary>
        /// CardReaderLanguage sınıfının yeni bir örneğini başlatır.
        /// </summary>
        /// <param name="name">Dilin ismini tutan bir string.</param>
        internal CardReaderLanguage(string name)
        {
            Name = name;
        }

        /// <summary>
        /// Dilin ismini tutan bir string alır.
        /// </summary>
        public string Name
        {
            get;
            private set;
        }
        /// <summary>
        /// Dilin yerel ismini temsil eden bir string alır.
        /// </summary>
        public string NativeName
        {
            get
            {
                // A new CultureInfo is built on every read. A Name the platform does not know
                // throws CultureNotFoundException here.
                return new CultureInfo(Name).NativeName;
            }
        }
        /// <summary>
        ///  Kapsayıcı dilin ismini, İngilizce olarak gösteren bir string alır.
        /// </summary>
        public string EnglishName
        {
            get
            {
                return new CultureInfo(Name).EnglishName;
            }
        }

        /// <summary>
        /// Bu örneğin bir bayt karşılığını döndürür.
        /// </summary>
        public byte[] ToBytes()
        {
            // The name is written as IA5 and ended with one zero byte, the same separator the list
            // constructor splits on.
            ByteArray result = new ByteArray(ByteArray.FromIA5String(Name));
            result.Append(new byte[] { 0 });

            return result.ToBytes();
        }
    }

    /// <summary>
    /// CardReader için seçili dil bilgilerini tutan yeni bir ReadOnlyCollectionBase nesnesi oluşturur.
    /// </summary>
    public class CardReaderLanguages : ReadOnlyCollectionBase, IListSource
    {
        private SetConfiguration setConfig;
        /// <summary>
        /// data is a list of ASCII names separated by zero bytes. The first name is the current
        /// language and the rest are the choices; empty parts are dropped.
        /// </summary>
        internal CardReaderLanguages(byte[] data, SetConfiguration setConfig)
        {
            this.setConfig = setConfig;

            string[] strings = global::System.Text.Encoding.ASCII.GetString(data).Split(new char[1], global::System.StringSplitOptions.RemoveEmptyEntries);
            // If data holds no names, strings is empty and this line throws
            // IndexOutOfRangeException.
            currentLanguage = new CardReaderLanguage(strings[0]);

            for (int i = 1; i < strings.Length; i++)
            {
                this.InnerList.Add(new CardReaderLanguage(strings[i]));
            }
            // With only a current language given, the list holds that language so it is never
            // empty.
            if (this.InnerList.Count == 0)
                InnerList.Add(CurrentLanguage);

        }

        private CardReaderLanguage currentLanguage;
        /// <summary>
        /// Geçerli dili tutan bir CardReaderLanguage nesnesi alır ya da ayarlar.
        /// </summary>
        public CardReaderLanguage CurrentLanguage
        {
            get
            {
                return currentLanguage;
            }
            // Every assignment is sent to the device at once through setConfig, even if the value
            // is unchanged. A null value throws before sending, but after the field has already
            // been set.
            set
            {
                currentLanguage = value;
                setConfig(value.ToBytes());
            }
        }

        /// <summary>
        /// Listedeki belirli dilin bilgilerini tutan bir CardReaderLanguage nesnesini alır.
        /// </summary>
        public CardReaderLanguage this[int index]
        {
            get
            {
                return (CardReaderLanguage)this.InnerList[index];
            }
        }

        /// <summary>
        /// CardReaderLanguage listesini döndüren, fofrech yapısında kullanılan bir Enumerator değeri döndürür.
        /// </summary>
        public Enumerator GetEnumerator()
        {
            return new Enumerator(this);
        }

        /// <summary>
        /// Collection dizisinde ContainsListCollection fonksiyonu kullanılırsa false değerini döndürür.
        /// </summary>
        public bool ContainsListCollection
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// Belirli bir IList döndürür. Sadece okunabilir, Collection dizisinden değer döndürebilir.
        /// </summary>
        public IList GetList()
        {
            return new ArrayList(this.InnerList);
        }

        /// <summary>
        /// CardReader dil bilgilerini tutan bir CardReaderLanguage listesi için Enumerator.
        /// </summary>
        public class Enumerator : IEnumerator
        {
            private CardReaderLanguage current;
            private CardReaderLanguages collection;
            private int index = -1;

            /// <summary>
            /// CardReaderLanguage sınıfının yeni bir örneğini başlatır.
            /// </summary>
            /// <param name="collection">The CardReaderLanguage nesnelerinin listesi.</param>
            internal Enumerator(CardReaderLanguages collection)
            {
                index = -1;
                this.collection = collection;
            }

            object IEnumerator.Current
            {
                get { return Current; }
            }

            /// <summary>
            /// Listedeki geçerli bir CardReader nın tüm dil bilgilerini tutan CardReaderLanguage nesnesi alır.
            /// </summary>
            /// <exception cref="System.IndexOutOfRangeException">CardReaderLanguage nesnelerinin sayımı başlamadı.</exception>
            public CardReaderLanguage Current
            {
                get
                {
                    if (index == -1 || index >= collection.Count)
                        throw new global::System.IndexOutOfRangeException("Enumerator not started.");
                    else
                        return current;
                }
            }

            /// <summary>
            /// Sabit listedeki sonraki elemana geçer.
            /// </summary>
            public bool MoveNext()
            {
                if (index < collection.Count - 1)
                {
                    index++;
                    current = collection[index];
                    return true;
                }
                else
                {
                    index = collection.Count;
                    return false;
                }
            }

            public void Reset()
            {
                index = -1;
                current = null;
            }
        }
    }
}
