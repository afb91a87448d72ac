/*
 * Byte-backed enums that name one-byte codes; all except the limit-state enum number their members
 * consecutively from zero.
 */
namespace PlusDomain {
    public enum VmsVehicleClass : byte {
        CARS_MOTORCYCLES = 0x00,

        CARS_TOWING_CARAVANS = 0x01,

        BUSES_COACHES = 0x02,

        GOODS_LESS_7_5_TONNES = 0x03,

        SPECIAL_GOODS = 0x04,

        GOODS_GREATER_7_5_TONNES = 0x05
    };


    /// <summary>
    /// Each non-zero member is its own bit from 0x01 to 0x80, so states can be OR-ed together;
    /// without a Flags attribute, ToString of 0x03 gives 3.
    /// </summary>
    public enum VmsLimitState : byte {
        NONE = 0x00,

        ENGINE_SPEED = 0x01,

        ROAD_SPEED = 0x02,

        ACCELERATION_CTRL = 0x04,

        FORWARD_PREDICT = 0x08,

        PEDAL_PUMP = 0x10,

        BLUE_LIGHT = 0x20,

        HMI_OVERRIDE = 0x40,

        HMI_SPEED_HOLD = 0x80,
    };

    public enum VmsDisplayStyle : byte {
        USA,

        EU
    };

    public enum VmsSpeedUnits : byte {
        KPH,

        MPH,
    };

    public enum VmsDistanceUnits : byte {
        METERS,

        FEET
    };

    /// <summary>
    /// Values are implicit, 0 to 4 in declaration order, so reordering members changes the byte
    /// each one maps to.
    /// </summary>
    public enum VmsInputSwitch1Function : byte {
        DISABLED,

        UNLIMITED_OVERRIDE,

        SPEED_HOLD,

        SECONDARY_SPEED_LIMIT,

        OVERRIDE_TO_SECONDARY_SPEED,
    };

    public enum VmsInputSwitch2Function : byte {
        DISABLED,

        HW_OVERRIDE,
    };

    public enum VmsInputSwitchPolarity : byte {
        ACTIVE_LOW,

        ACTIVE_HIGH
    }
}
