using System;

namespace MELSALIO.WorkStation.Automation.Interface.V0.Units
{
    /// <summary>
    /// A decimal prefix of a unit; the value is its power of ten.
    /// </summary>
    public enum UnitPrefix
    {
        Pico = -12,
        Nano = -9,
        Micro = -6,
        Milli = -3,
        Centi = -2,
        Deci = -1,
        None = 0,
        Deca = 1,
        Hecto = 2,
        Kilo = 3,
        Mega = 6,
        Giga = 9,
        Tera = 12,
    }

    /// <summary>
    /// A <see cref="Unit"/> with an optional <see cref="UnitPrefix"/>.
    /// </summary>
    [Serializable]
    public struct PrefixedUnit
    {
        public PrefixedUnit(Unit unit, UnitPrefix prefix = UnitPrefix.None)
        {
            Unit = unit;
            Prefix = prefix;
        }

        public Unit Unit { get; }

        public UnitPrefix Prefix { get; }
    }
}
