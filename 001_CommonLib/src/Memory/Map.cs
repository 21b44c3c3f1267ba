using System;

namespace CommonLib.Memory
{
    /// <summary>A named memory map, kept in a MapCollection.</summary>
    [Serializable]
    public class Map : ICloneable
    {
        public String Name { get; set; }

        public Map() { }

        public Map(String p_name)
        {
            Name = p_name;
        }

        public object Clone()
        {
            return MemberwiseClone();
        }
    }
}
