/*
 * Stores Map objects in order, with lookup by name and cloning that copies each map.
 */
using System;
using System.Collections.ObjectModel;


namespace CommonLib.Memory
{
    [Serializable]
    public class MapCollection : Collection<Map>, ICloneable
    {
        public Map FindByName(
            String p_name)
        {
            foreach (Map map in this)
            {
                // Ordinal, case-sensitive match; the first of any duplicate names is returned.
                if (map.Name == p_name) return map;
            }
            // Null, not an exception, signals that no map has that name.
            return null;
        }
     
        public object Clone()
        {
            MapCollection clone = new MapCollection();
            foreach (Map map in this)
            {
                clone.Add((Map)map.Clone());
            }
            return clone;
        }
    }
}
