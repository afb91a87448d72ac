using System;

// Compiled into L250_DLL although the namespace is PlusDeviceHandler: the option blocks here carry these
// attributes, and PlusDeviceHandler references L250_DLL, so a separate project would close a cycle.
namespace PlusDeviceHandler
{
    /// <summary>How a device option value is kept in the unified options store.</summary>
    public enum DbStorageUnitType
    {
        Default,
        Seconds,
        Minutes,
        Hours,
        Days,
        DateTime1900Rule,
        L250,
        Mult10,
        Mult1000
    }

    /// <summary>Marks a class whose properties map onto unified options.</summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class UnifiedOptionsAttribute : Attribute
    {
        public DbStorageUnitType UnitType { get; set; }
        public string OptionType { get; set; }
        public string Version { get; set; }
    }

    /// <summary>
    /// Maps a device option field onto the unified option of that label: the option's value type, how it
    /// is stored and the scale between the device value and the option value (1000 ms per second ...).
    /// </summary>
    [AttributeUsage(AttributeTargets.Property | AttributeTargets.Field)]
    public class UnifiedOptionAttribute : Attribute
    {
        public string Label { get; }
        public Type ValueType { get; }
        public DbStorageUnitType UnitType { get; }
        public int Scale { get; }

        public UnifiedOptionAttribute(string label, Type valueType, DbStorageUnitType unitType = DbStorageUnitType.Default, int scale = 1)
        {
            Label = label;
            ValueType = valueType;
            UnitType = unitType;
            Scale = scale;
        }
    }
}
