/*
 * Declares the MMU options class: its fixed sizing constants, a reflection cache field, the block
 * preamble and the first ten image mask options, each exposed to the option system through a
 * UnifiedOption attribute.
 */
using System.Reflection;
using PlusDeviceHandler;

namespace L250_DLL
{
	public partial class Protocol
	{
		// =====================================================================
		// MMU configuration options.
		// =====================================================================
		[UnifiedOptions]
		public partial class MmuOptions
		{
			/// <summary>
			/// Fixed counts: 32 event mask words, 6 legacy program tests, and 24 each of program
			/// and random tests.
			/// </summary>
			private const int MAX_EVENT_MASK = 32;
			private const int NUM_LEGACY_PROGRAM_TESTS = 6;
			private const int NUM_PROGRAM_TESTS = 24;     // Number of program tests.
			private const int NUM_RANDOM_TESTS = 24;     // Number of random tests.

			/// <summary>
			/// Holds a PropertyInfo array once assigned and starts as null.
			/// </summary>
			private PropertyInfo[] _PropertyInfos;

			/// <summary>
			/// Block header as an auto-property with a public setter, so callers can replace it as
			/// a whole.
			/// </summary>
			public BlockPreamble preamble
			{
				get;
				set;
			}

			/// <summary>
			/// Labels count from 0 while property names count from 1, so eventImageMask1 is shown
			/// as "Image Mask 0".
			/// </summary>
			[UnifiedOption("Image Mask 0", typeof(uint), DbStorageUnitType.Default, 1)]
			public uint eventImageMask1 { set; get; }

			[UnifiedOption("Image Mask 1", typeof(uint), DbStorageUnitType.Default, 1)]
			public uint eventImageMask2 { set; get; }

			[UnifiedOption("Image Mask 2", typeof(uint), DbStorageUnitType.Default, 1)]
			public uint eventImageMask3 { set; get; }

			[UnifiedOption("Image Mask 3", typeof(uint), DbStorageUnitType.Default, 1)]
			public uint eventImageMask4 { set; get; }

			[UnifiedOption("Image Mask 4", typeof(uint), DbStorageUnitType.Default, 1)]
			public uint eventImageMask5 { set; get; }

			[UnifiedOption("Image Mask 5", typeof(uint), DbStorageUnitType.Default, 1)]
			public uint eventImageMask6 { set; get; }

			[UnifiedOption("Image Mask 6", typeof(uint), DbStorageUnitType.Default, 1)]
			public uint eventImageMask7 { set; get; }

			[UnifiedOption("Image Mask 7", typeof(uint), DbStorageUnitType.Default, 1)]
			public uint eventImageMask8 { set; get; }

			[UnifiedOption("Image Mask 8", typeof(uint), DbStorageUnitType.Default, 1)]
			public uint eventImageMask9 { set; get; }

			[UnifiedOption("Image Mask 9", typeof(uint), DbStorageUnitType.Default, 1)]
			public uint eventImageMask10 { set; get; }
		}
	}
}
