namespace TwinCAT.Ads.Internal
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;

    /// <summary>
    /// Provides the mechanism for raising an event at a user-defined interval using a System.Windows.Forms.Timer.
    /// </summary>
    internal class WindowsFormTimer : ITimer, IDisposable
    {
        private Timer timer;
        private EventHandler tickHandler;
        public bool inTimer;

        /// <summary>
        /// Occurs when the specified timer interval has elapsed and the timer is enabled.
        /// </summary>
        public event EventHandler Tick
        {
            // The add and remove accessors lock on this instance, so concurrent subscriptions do
            // not lose each other.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Combining with a null list simply yields the new handler.
                tickHandler = (EventHandler)Delegate.Combine(tickHandler, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                tickHandler = (EventHandler)Delegate.Remove(tickHandler, value);
            }
        }

        /// <summary>
        /// Initializes a new instance of the WindowsFormTimer class.
        /// </summary>
        public WindowsFormTimer()
        {
            timer = new Timer();
            timer.Tick += OnTick;
            inTimer = false;
        }

        /// <summary>
        /// Stops the timer. 
        /// </summary>
        public void Dispose()
        {
            timer.Dispose();
        }

        /// <summary>
        /// Gets or sets the time, in milliseconds, before the <see cref="E:Tick" /> event is raised.
        /// </summary>
        public int Interval
        {
            get
            {
                return timer.Interval;
            }
            set
            {
                // Windows Forms rejects values below 1 with ArgumentOutOfRangeException.
                timer.Interval = value;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the timer is running. 
        /// </summary>
        public bool Enabled
        {
            get
            {
                return timer.Enabled;
            }
            set
            {
                timer.Enabled = value;
            }
        }

        /// <summary>
        /// Raises the <see cref="E:Tick" /> event unless a previous tick is still being handled.
        /// </summary>
        /// <param name="sender">The source of the event. </param>
        /// <param name="e">An Object that contains no event data. </param>
        private void OnTick(object sender, EventArgs e)
        {
            // A handler that pumps messages, for example through a modal dialog, lets the message
            // loop raise Tick again on the same thread; this flag drops such nested ticks rather
            // than queuing them.
            if (inTimer)
            {
                return;
            }
            inTimer = true;
            try
            {
                // The local copy keeps the null check and the call on the same delegate even if a
                // subscriber is removed in between.
                EventHandler handler = tickHandler;
                if (handler != null)
                {
                    handler(this, new EventArgs());
                }
            }
            finally
            {
                inTimer = false;
            }
        }
    }

}
namespace TwinCAT.Ads.Internal
{
    using System;
    using System.IO;
    using TwinCAT.Ads;

    /// <summary>
    /// This class represents the 24 bytes from the AdsSymbolUploadInfo
    /// 4byte uint (symbols) contains the amount of symbols
    /// 4byte uint (symbolSize) contains the byte size of the symbol information
    /// 4byte uint (datatypes) contains the amount of datatypesymbols
    /// 4byte uint (dataTypeSize) contains the byte size of the datatypesymbol information
    /// 4byte uint (maxDynamicSymbols) contains the amount of dynamic symbols that are possible on the target
    /// 4byte uint (usedDynamicSymbols) contains the amount of dynamic symbols that are used on the target
    /// </summary>
    internal class AdsSymbolUploadInfo
    {
        public uint symbols;
        public uint symbolSize;
        public uint datatypes;
        public uint datatypeSize;
        public uint maxDynamicSymbols;
        public uint usedDynamicSymbols;

        /// <summary>
        /// Parses the information out of the reader
        /// </summary>
        /// <param name="reader">The binaryreader from the memorystream including the content of the read</param>
        /// <param name="bInfo2">reads the sum up information with 8 bytes if false otherwise 24 bytes</param>
        public AdsSymbolUploadInfo(BinaryReader reader, bool bInfo2)
            : this()
        {
            // BinaryReader reads little-endian and advances the stream, so the caller must supply
            // at least 8 bytes for the short form or 24 for the long one.
            this.symbols = reader.ReadUInt32();	//First value of the Uploadinfo
            this.symbolSize = reader.ReadUInt32();	//second value of the Uploadinfo
            if (bInfo2)
            {
                this.datatypes = reader.ReadUInt32();
                this.datatypeSize = reader.ReadUInt32();
                this.maxDynamicSymbols = reader.ReadUInt32();
                this.usedDynamicSymbols = reader.ReadUInt32();
            }
            else //default values if it is an Info with only 2 uints
            {
                // In the short form only the symbol count and size exist, so every other field is
                // zero.
                this.datatypes = 0;	//datatype size was not in the AdsSymbolUploadInfo in old versions
                this.datatypeSize = 0;
                this.maxDynamicSymbols = 0;
                this.usedDynamicSymbols = 0;
            }
        }

        /// <summary>
        /// All fields stay zero until the parsing constructor assigns them.
        /// </summary>
        internal AdsSymbolUploadInfo()
        {
        }
    }

    internal static class DataTypeFlagConverter
    {
        /// <summary>
        /// As the size of AdsDataTypeEntry.Flags is 2 bytes TheAdsDataTypeFlags have to be reduced
        /// </summary>
        /// <param name="subItemFlags">The extended flags which has to be reduced</param>
        internal static AdsSymbolFlags Convert(AdsDataTypeFlags subItemFlags)
        {
            // Only these five flags carry over, and any other data-type flag is dropped.
            AdsSymbolFlags converted = AdsSymbolFlags.NoneMask;

            // Each test requires every bit of the flag to be set, not just any one of them.
            if ((subItemFlags & AdsDataTypeFlags.ReferenceTo) == AdsDataTypeFlags.ReferenceTo)
            {
                converted |= AdsSymbolFlags.ReferenceTo;
            }
            if ((subItemFlags & AdsDataTypeFlags.TComInterfacePtr) == AdsDataTypeFlags.TComInterfacePtr)
            {
                converted |= AdsSymbolFlags.TComInterfacePtr;
            }
            if ((subItemFlags & AdsDataTypeFlags.BitValues) == AdsDataTypeFlags.BitValues)
            {
                converted |= AdsSymbolFlags.BitValues;
            }
            if ((subItemFlags & AdsDataTypeFlags.TypeGuid) == AdsDataTypeFlags.TypeGuid)
            {
                converted |= AdsSymbolFlags.TypeGuid;
            }
            if ((subItemFlags & AdsDataTypeFlags.Persistent) == AdsDataTypeFlags.Persistent)
            {
                converted |= AdsSymbolFlags.Persistent;
            }
            return converted;
        }
    }
}
