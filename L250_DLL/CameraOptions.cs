/*
 * Declares the L250 camera settings as a class nested inside Protocol. It holds a block preamble,
 * then 32 image mask values and 25 transmit mask values, each a uint. Each mask property has a
 * UnifiedOption attribute that gives its label and declares its type as uint. The UnifiedOptions
 * attribute on the class links the whole set to the L250 storage unit type, the option type
 * "Camera Options" and version "10". The code shown has no methods, only auto-properties whose
 * attributes describe each stored value.
 */
using System;

namespace L250_DLL
{
    using PlusDeviceHandler;

    #region Camera Options

    public partial class Protocol
    {
        [UnifiedOptions( UnitType = DbStorageUnitType.L250, OptionType = "Camera Options", Version = "10" )]
        public partial class CameraOptions
        {
            /// <summary>
            /// Set to 32, the same as the number of image mask properties declared below
            /// (eventImageMask1 through eventImageMask32), but larger than the 25 transmit mask
            /// properties.
            /// </summary>
            private const int MAX_EVENT_MASK = 32;

            /// <summary>
            /// Holds an array of reflection PropertyInfo entries. It has no initializer, so it is
            /// null until something assigns it.
            /// </summary>
            System.Reflection.PropertyInfo[] _PropertyInfos;

            /// <summary>
            /// Header of the settings block, typed as BlockPreamble. It has no UnifiedOption
            /// attribute, so unlike every mask below it is not labelled as an option.
            /// </summary>
            public BlockPreamble preamble { get; set; }

            /// <summary>
            /// Labels count from 0 but property names count from 1. Here the property
            /// eventImageMask1 has the label "Image Mask 0", so a label with index n belongs to
            /// property eventImageMask(n+1). Any code or data that pairs labels with property names
            /// must keep this offset of one.
            /// </summary>
            [UnifiedOption( "Image Mask 0", typeof( uint ) )]
            public uint eventImageMask1 { get; set; }
            [UnifiedOption( "Image Mask 1", typeof( uint ) )]
            public uint eventImageMask2 { get; set; }
            [UnifiedOption( "Image Mask 2", typeof( uint ) )]
            public uint eventImageMask3 { get; set; }
            [UnifiedOption( "Image Mask 3", typeof( uint ) )]
            public uint eventImageMask4 { get; set; }
            [UnifiedOption( "Image Mask 4", typeof( uint ) )]
            public uint eventImageMask5 { get; set; }
            [UnifiedOption( "Image Mask 5", typeof( uint ) )]
            public uint eventImageMask6 { get; set; }
            [UnifiedOption( "Image Mask 6", typeof( uint ) )]
            public uint eventImageMask7 { get; set; }
            [UnifiedOption( "Image Mask 7", typeof( uint ) )]
            public uint eventImageMask8 { get; set; }
            [UnifiedOption( "Image Mask 8", typeof( uint ) )]
            public uint eventImageMask9 { get; set; }
            [UnifiedOption( "Image Mask 9", typeof( uint ) )]
            public uint eventImageMask10 { get; set; }
            [UnifiedOption( "Image Mask 10", typeof( uint ) )]
            public uint eventImageMask11 { get; set; }
            [UnifiedOption( "Image Mask 11", typeof( uint ) )]
            public uint eventImageMask12 { get; set; }
            [UnifiedOption( "Image Mask 12", typeof( uint ) )]
            public uint eventImageMask13 { get; set; }
            [UnifiedOption( "Image Mask 13", typeof( uint ) )]
            public uint eventImageMask14 { get; set; }
            [UnifiedOption( "Image Mask 14", typeof( uint ) )]
            public uint eventImageMask15 { get; set; }
            /// <summary>
            /// Worked example of the offset: the label "Image Mask 15" belongs to eventImageMask16,
            /// not eventImageMask15.
            /// </summary>
            [UnifiedOption( "Image Mask 15", typeof( uint ) )]
            public uint eventImageMask16 { get; set; }
            [UnifiedOption( "Image Mask 16", typeof( uint ) )]
            public uint eventImageMask17 { get; set; }
            [UnifiedOption( "Image Mask 17", typeof( uint ) )]
            public uint eventImageMask18 { get; set; }
            [UnifiedOption( "Image Mask 18", typeof( uint ) )]
            public uint eventImageMask19 { get; set; }
            [UnifiedOption( "Image Mask 19", typeof( uint ) )]
            public uint eventImageMask20 { get; set; }
            [UnifiedOption( "Image Mask 20", typeof( uint ) )]
            public uint eventImageMask21 { get; set; }
            [UnifiedOption( "Image Mask 21", typeof( uint ) )]
            public uint eventImageMask22 { get; set; }
            [UnifiedOption( "Image Mask 22", typeof( uint ) )]
            public uint eventImageMask23 { get; set; }
            [UnifiedOption( "Image Mask 23", typeof( uint ) )]
            public uint eventImageMask24 { get; set; }
            [UnifiedOption( "Image Mask 24", typeof( uint ) )]
            public uint eventImageMask25 { get; set; }
            [UnifiedOption( "Image Mask 25", typeof( uint ) )]
            public uint eventImageMask26 { get; set; }
            [UnifiedOption( "Image Mask 26", typeof( uint ) )]
            public uint eventImageMask27 { get; set; }
            [UnifiedOption( "Image Mask 27", typeof( uint ) )]
            public uint eventImageMask28 { get; set; }
            [UnifiedOption( "Image Mask 28", typeof( uint ) )]
            public uint eventImageMask29 { get; set; }
            [UnifiedOption( "Image Mask 29", typeof( uint ) )]
            public uint eventImageMask30 { get; set; }
            [UnifiedOption( "Image Mask 30", typeof( uint ) )]
            public uint eventImageMask31 { get; set; }
            /// <summary>
            /// This is the last image mask, with label index 31 and name suffix 32, which gives 32
            /// image masks in total.
            /// </summary>
            [UnifiedOption( "Image Mask 31", typeof( uint ) )]
            public uint eventImageMask32 { get; set; }

            /// <summary>
            /// Transmit masks use the same scheme as the image masks: zero-based labels, one-based
            /// names and uint values. There are 25 of them, labelled "Transmit Mask 0" through
            /// "Transmit Mask 24", so their count does not reach MAX_EVENT_MASK.
            /// </summary>
            [UnifiedOption("Transmit Mask 0", typeof(uint))]
            public uint eventTransmitMask1 { get; set; }
            [UnifiedOption("Transmit Mask 1", typeof(uint))]
            public uint eventTransmitMask2 { get; set; }
            [UnifiedOption("Transmit Mask 2", typeof(uint))]
            public uint eventTransmitMask3 { get; set; }
            [UnifiedOption("Transmit Mask 3", typeof(uint))]
            public uint eventTransmitMask4 { get; set; }
            [UnifiedOption("Transmit Mask 4", typeof(uint))]
            public uint eventTransmitMask5 { get; set; }
            [UnifiedOption("Transmit Mask 5", typeof(uint))]
            public uint eventTransmitMask6 { get; set; }
            [UnifiedOption("Transmit Mask 6", typeof(uint))]
            public uint eventTransmitMask7 { get; set; }
            [UnifiedOption("Transmit Mask 7", typeof(uint))]
            public uint eventTransmitMask8 { get; set; }
            [UnifiedOption("Transmit Mask 8", typeof(uint))]
            public uint eventTransmitMask9 { get; set; }
            [UnifiedOption("Transmit Mask 9", typeof(uint))]
            public uint eventTransmitMask10 { get; set; }
            [UnifiedOption("Transmit Mask 10", typeof(uint))]
            public uint eventTransmitMask11 { get; set; }
            [UnifiedOption("Transmit Mask 11", typeof(uint))]
            public uint eventTransmitMask12 { get; set; }
            [UnifiedOption("Transmit Mask 12", typeof(uint))]
            public uint eventTransmitMask13 { get; set; }
            [UnifiedOption("Transmit Mask 13", typeof(uint))]
            public uint eventTransmitMask14 { get; set; }
            [UnifiedOption("Transmit Mask 14", typeof(uint))]
            public uint eventTransmitMask15 { get; set; }
            [UnifiedOption("Transmit Mask 15", typeof(uint))]
            public uint eventTransmitMask16 { get; set; }
            [UnifiedOption("Transmit Mask 16", typeof(uint))]
            public uint eventTransmitMask17 { get; set; }
            [UnifiedOption("Transmit Mask 17", typeof(uint))]
            public uint eventTransmitMask18 { get; set; }
            [UnifiedOption("Transmit Mask 18", typeof(uint))]
            public uint eventTransmitMask19 { get; set; }
            [UnifiedOption("Transmit Mask 19", typeof(uint))]
            public uint eventTransmitMask20 { get; set; }
            [UnifiedOption("Transmit Mask 20", typeof(uint))]
            public uint eventTransmitMask21 { get; set; }
            [UnifiedOption("Transmit Mask 21", typeof(uint))]
            public uint eventTransmitMask22 { get; set; }
            [UnifiedOption("Transmit Mask 22", typeof(uint))]
            public uint eventTransmitMask23 { get; set; }
            [UnifiedOption("Transmit Mask 23", typeof(uint))]
            public uint eventTransmitMask24 { get; set; }
            /// <summary>
            /// Last property of the class. Its label "Transmit Mask 24" belongs to the property
            /// eventTransmitMask25.
            /// </summary>
            [UnifiedOption("Transmit Mask 24", typeof(uint))]
            public uint eventTransmitMask25 { get; set; }
        }
    }

    #endregion Camera Options
}
