using System;

namespace CommonLib.Memory
{
    /// <summary>An address range from Start to End, both included, kept in a RangeCollection.</summary>
    [Serializable]
    public class Range : ICloneable
    {
        public UInt32 Start { get; set; }
        public UInt32 End { get; set; }

        public Range() { }

        public Range(UInt32 p_start, UInt32 p_end)
        {
            Start = p_start;
            End = p_end;
        }

        public Boolean IsInRange(UInt32 address)
        {
            return address >= Start && address <= End;
        }

        public object Clone()
        {
            return MemberwiseClone();
        }
    }
}
