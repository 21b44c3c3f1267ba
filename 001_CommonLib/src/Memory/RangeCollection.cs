/*
 * Groups Range objects so one address can be checked against all of them, and copies the set by
 * cloning each range.
 */
using System;
using System.Collections.ObjectModel;


namespace CommonLib.Memory
{
    [Serializable]
    public class RangeCollection : Collection<Range>, ICloneable
    {
        public RangeCollection() { }

        public Boolean IsInRange(UInt32 address)
        {
            foreach (Range range in Items)
            {
                // Stops at the first range that contains the address.
                if (range.IsInRange(address)) return true;
            }
            // An empty collection reports false for every address.
            return false;
        }

        public object Clone()
        {
            RangeCollection clone = new RangeCollection();
            foreach (Range range in this)
            {
                clone.Add((Range)range.Clone());
            }
            return clone;
        }
    }
}
