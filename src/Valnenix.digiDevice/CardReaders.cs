/*
 * Keeps the set of connected card readers keyed by connection path and raises connected and
 * disconnected events as that set changes. Detection runs once about a second after construction
 * and again on every connection added or removed notification. Each run enumerates HID devices and
 * smart-card readers, keeps readers already known by path, probes new paths through AddCardReader,
 * closes readers whose path vanished, swaps in the new dictionary and only then fires the queued
 * events. A static flag stops a run from starting while another is in progress.
 */
using System;
using System.Threading;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;

namespace Valnenix.digiDevice
{
    /// <summary>
    /// Represents a list of available CardReaders
    /// </summary>
    public class CardReaders : IEnumerable
    {
        /// <summary>
        /// Walks a snapshot of the dictionary's keys taken when the enumerator is created. Because
        /// DetectConnections installs a new dictionary rather than changing the old one, an
        /// enumerator keeps iterating the set it started with.
        /// </summary>
        public class Enumerator : IEnumerator
        {
            private CardReader current = null;
            private int index = -1;
            private HybridDictionary collection;
            private string[] keys;

            internal Enumerator(HybridDictionary collection)
            {
                index = -1;
                this.collection = collection;
                this.keys = new String[collection.Keys.Count];
                collection.Keys.CopyTo(keys, 0);
            }

            object IEnumerator.Current
            {
                get
                {
                    return Current;
                }
            }

            public CardReader Current
            {
                get
                {
                    // Before the first MoveNext, or after Reset, index is -1 and reading Current
                    // throws; after MoveNext has returned false, index equals Count, so Current
                    // still returns the last reader.
                    if ((index == -1) || (index > this.collection.Count))
                    {
                        throw new IndexOutOfRangeException("Enumerator not started.");
                    }
                    return current;
                }
            }

            /// <summary>
            /// Moves to the next CardReader in the list
            /// </summary>
            /// <returns></returns>
            public bool MoveNext()
            {
                // Advances while another key remains; at the end index is pinned to Count so
                // repeated calls keep returning false.
                if (index < this.collection.Count - 1)
                {
                    index++;
                    current = (CardReader)(this.collection[this.keys[this.index]]);
                    return true;
                }
                index = this.collection.Count;
                return false;
            }

            /// <summary>
            /// Resets the current position back to the default.
            /// </summary>
            public void Reset()
            {
                index = -1;
                current = null;
            }
        }

        /// <summary>
        /// Static, so the guard is shared by every CardReaders instance, not just this one.
        /// </summary>
        private static bool inDetectConnections = false;

        /// <summary>
        /// Raised when a new CardReader is connected.
        /// </summary>
        public event CardReaderConnectionEventHandler CardReaderConnected;
        /// <summary>
        /// Raised when a CardReader is disconnected.
        /// </summary>
        public event CardReaderConnectionEventHandler CardReaderDisconnected;

        /// <summary>
        /// Raises the CardReaderConnected event
        /// </summary>
        protected virtual void OnCardReaderConnected(CardReaderConnectionEventArgs e)
        {
            CardReaderConnectionEventHandler handler = CardReaderConnected;
            if (handler != null) handler(this, e);
        }
        /// <summary>
        /// Raises the CardReaderDisconnected event
        /// </summary>
        protected virtual void OnCardReaderDisconnected(CardReaderConnectionEventArgs e)
        {
            CardReaderConnectionEventHandler handler = CardReaderDisconnected;
            if (handler != null) handler(this, e);
        }

        private HybridDictionary cardReaders = new HybridDictionary();

        internal CardReaders()
        {
            Connections.ConnectionAdded += new EventHandler(Connections_ConnectionAdded);
            Connections.ConnectionRemoved += new EventHandler(Connections_ConnectionRemoved);

            // One-shot timer: due after 1000 ms with no period. The callback disposes the timer
            // through the captured variable, which is assigned before the callback can run, then
            // does the first detection.
            Timer timer = null;
            timer = new Timer(o =>
            {
                timer.Dispose();

                DetectConnections();
            }, null, 1000, Timeout.Infinite);
        }

        ~CardReaders()
        {
            Close();
        }

        internal void Close()
        {
            // Removal works with fresh delegates because delegates compare equal when they wrap
            // the same method on the same target.
            Connections.ConnectionAdded -= new EventHandler(Connections_ConnectionAdded);
            Connections.ConnectionRemoved -= new EventHandler(Connections_ConnectionRemoved);

            // Closes every known reader; the dictionary itself is left as it is.
            foreach (CardReader cardReader in cardReaders.Values)
                cardReader.Close();
        }

        /// <summary>
        /// Returns the current number of CardReaders
        /// </summary>
        public int Count
        {
            get { return cardReaders.Count; }
        }

        /// <summary>
        /// Linear search returning the first reader whose Name matches, or null when none does.
        /// </summary>
        public CardReader FindReader(string name)
        {
            foreach (CardReader reader in cardReaders.Values)
            {
                if (reader.Name == name)
                    return reader;
            }

            return null;
        }

        public Enumerator GetEnumerator()
        {
            return new Enumerator(cardReaders);
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return new Enumerator(cardReaders);
        }

        /// <summary>
        /// Returns the CardReader at the specified connection path.
        /// </summary>
        /// <param name="connectionPath"></param>
        /// <returns></returns>
        public CardReader this[string connectionPath]
        {
            get
            {
                // Unknown paths give null instead of throwing.
                if (cardReaders.Contains(connectionPath))
                    return (CardReader)cardReaders[connectionPath];

                return null;
            }
        }

        private void Connections_ConnectionAdded(object sender, EventArgs e)
        {
            DetectConnections();
        }
        private void Connections_ConnectionRemoved(object sender, EventArgs e)
        {
            DetectConnections();
        }

        /// <summary>
        /// Opens a connection of the given kind and checks that it answers. A protocol mismatch or
        /// a DigiDeviceException gets one more attempt (after 100 ms for a mismatch), and a further
        /// failure returns null. Any other exception returns null, including the one thrown when
        /// a type not handled below leaves connection null.
        /// </summary>
        private CardReader AddCardReader(CardReaderType cardReaderType, string connectionPath)
        {
            ConnectionBase connection = null;
            switch (cardReaderType)
            {
                case CardReaderType.digicard:
                    connection = new HIDConnection(connectionPath);
                    break;

                case CardReaderType.PCSC:
                    connection = new SmartCardConnection(connectionPath);
                    break;
            }

            // One retry is allowed in total, shared by both retryable exception kinds; a
            // DigiDeviceException retries at once, without the pause a protocol mismatch gets.
            bool retryAllowed = true;
            while (true)
                try
                {
                    connection.Connect();
                    connection.ExecuteCommand(Protocol.AskAcknowledge());

                    var cardReader = new CardReader(connection);

                    //test communication with the card reader
                    var id = cardReader.Identity;

                    return cardReader;
                }
                catch (ProtocolMismatchException)
                {
                    // The first failure earns one more attempt after a short pause. A further
                    // failure gives up with null.
                    if (retryAllowed) retryAllowed = false;
                    else return null;

                    Thread.Sleep(100);
                    continue;
                }
                catch (DigiDeviceException)
                {
                    if (retryAllowed) retryAllowed = false;
                    else return null;

                    continue;
                }
                catch (Exception)
                {
                    return null;
                }
        }

        private void DetectConnections()
        {
            // The culture is set before the guard, so even a call that returns early changes the
            // calling thread's UI culture.
            Thread.CurrentThread.CurrentUICulture = DeviceManager.Settings.Language;

            // A call that arrives while a pass is running, including one from an event handler
            // fired below, returns at once without scanning.
            if (inDetectConnections)
                return;

            try
            {
                inDetectConnections = true;


                // Built from scratch each pass so the old dictionary stays intact for comparison
                // and for enumerators already walking it.
                HybridDictionary newCardReaders = new HybridDictionary();
                // Events are queued instead of raised here so handlers run only after cardReaders
                // has been replaced and see the new set.
                var actionsToFire = new List<Action>();

                //detect HID devices
                var pathsHID = ObveRix.Utilities.Hid.GetDevices(0x266B, new ushort[] { 0x0c00, 0x0c02, 0x0c03, 0x0f00 });
                foreach (var path in pathsHID)
                {
                    // A path listed twice is probed only once.
                    if (newCardReaders.Contains(path))
                        continue;

                    // A reader already known under this path is carried over without probing it
                    // again.
                    if (cardReaders.Contains(path))
                        newCardReaders.Add(path, cardReaders[path]);
                    else
                    {
                        // Paths with this product ID get an extra one-second wait before the first
                        // probe.
                        if (path.Contains("pid_0c03")) Thread.Sleep(1000);

                        // A null result leaves the path out of the new set, so it is probed again
                        // on the next pass.
                        var cardReader = AddCardReader(CardReaderType.digicard, path);

                        if (cardReader != null)
                        {
                            newCardReaders.Add(path, cardReader);
                            actionsToFire.Add(() => OnCardReaderConnected(new CardReaderConnectionEventArgs(cardReader)));
                        }
                    }
                }

                //detect Windows SmartCard devices
                var pathsPCSC = ObveRix.Utilities.SmartCard.GetReaders();
                // Smart-card readers go through the same steps as HID devices, without the extra
                // wait.
                foreach (var path in pathsPCSC)
                {
                    if (newCardReaders.Contains(path))
                        continue;

                    if (cardReaders.Contains(path))
                        newCardReaders.Add(path, cardReaders[path]);
                    else
                    {
                        var cardReader = AddCardReader(CardReaderType.PCSC, path);

                        if (cardReader != null)
                        {
                            newCardReaders.Add(path, cardReader);
                            actionsToFire.Add(() => OnCardReaderConnected(new CardReaderConnectionEventArgs(cardReader)));
                        }
                    }
                }

                //check if there are any card readers that have been disconnected
                foreach (CardReader cardReader in cardReaders.Values)
                {
                    // Readers whose path no longer shows up are closed at once, while their
                    // disconnected event waits in the queue with the others.
                    if (!newCardReaders.Contains(cardReader.ConnectionPath))
                    {
                        actionsToFire.Add(() => OnCardReaderDisconnected(new CardReaderConnectionEventArgs(cardReader)));

                        //close the cardreader just in case (e.g if this sync went wrong)
                        cardReader.Close();
                    }
                }

                //sync the new list
                cardReaders = newCardReaders;

                // Handlers run while the guard is still set, so a detection they trigger directly
                // returns without scanning.
                foreach (var action in actionsToFire)
                    action();
            }
            finally
            {
                // Cleared in finally so an exception from enumeration, probing or a handler cannot
                // leave detection blocked for good.
                inDetectConnections = false;
            }
        }
    }
}
