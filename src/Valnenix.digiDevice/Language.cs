using System.Collections;
using System.ComponentModel;
namespace Valnenix.digiDevice
{
    /// <summary>
    /// DD100 cihazının, kullanıcı arayüzünde yerelleştirilmiş bir metin gösterir.
    /// </summary>
    public class Language
    {
        /// <summary>
        /// Language sınıfının yeni bir örneğini başlatır
        /// </summary>
        /// <param name="index">DD100 için dil kodu.</param>
        /// <param name="nativeName">Dilin anadil ismi.</param>
        internal Language(byte index, string nativeName)
        {
            Index = index;
            NativeName = nativeName;
        }

        /// <summary>
        /// DD100 için dil kodu.
        /// </summary>
        public byte Index
        {
            get;
            private set;
        }
        /// <summary>
        /// Dilin yerel ismi.
        /// </summary>
        public string NativeName
        {
            get;
            private set;
        }
    }

    /// <summary>
    /// Kullanılabilir dil listesini tutan bir ReadOnlyCollectionBase nesnesi içerir.
    /// </summary>
    public class Languages : ReadOnlyCollectionBase, IListSource
    {
        #region Comparer

        /// <summary>
        /// Sorts by NativeName with the culture-aware string.Compare. Any item that is not a
        /// Language makes the cast yield null and throws.
        /// </summary>
        private class Comparer : IComparer
        {
            public int Compare(object x, object y)
            {
                return string.Compare((x as Language).NativeName, (y as Language).NativeName);
            }
        }

        #endregion

        internal Languages()
        {
            
        }

        internal void Add(Language language)
        {
            this.InnerList.Add(language);
        }
        /// <summary>
        /// Orders the list by native name. The Index values keep their device codes, so list
        /// position and Index can differ after sorting.
        /// </summary>
        internal void Sort()
        {
            this.InnerList.Sort(new Comparer());
        }

        /// <summary>
        /// Listedeki belirli dilin bilgilerini tutan bir Language nesnesini alır.
        /// </summary>
        public Language this[int index]
        {
            get
            {
                return (Language)this.InnerList[index];
            }
        }

        /// <summary>
        /// Languages listesini döndüren foreach yapısında kullanılabilen bir Enumerator değeri döndürür.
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
            // Returns a copy, so binding consumers cannot change the internal list.
            return new ArrayList(this.InnerList);
        }

        /// <summary>
        /// DD100 saatlerindeki dil bilgilerini tutan bir Languages listesi için Enumerator.
        /// </summary>
        public class Enumerator : IEnumerator
        {
            private Language current;
            private Languages collection;
            private int index = -1;

            /// <summary>
            /// Languages enumerator sınıfının yeni bir örneğini başlatır.
            /// </summary>
            /// <param name="collection">Dil listesi.</param>
            internal Enumerator(Languages collection)
            {
                index = -1;
                this.collection = collection;
            }

            object IEnumerator.Current
            {
                get { return Current; }
            }

            /// <summary>
            /// Listedeki geçerli bir DD100 nin, dil kodu ve dilin yerel ismini tutan Language nesnesini alır.
            /// </summary>
            /// <exception cref="System.IndexOutOfRangeException">Numaralandırma başlatılmadı.</exception>
            public Language Current
            {
                get
                {
                    // Throws both before the first MoveNext and after the end, since MoveNext sets
                    // index to Count on exhaustion.
                    if (index == -1 || index >= collection.Count)
                        throw new global::System.IndexOutOfRangeException("Enumerator not started.");
                    else
                        return current;
                }
            }

            /// <summary>
            /// Sıralama listesindeki sonraki öğeye geçer.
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
