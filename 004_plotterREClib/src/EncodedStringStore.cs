// Stand-in for the hidden string store that BaseForm reads its control names from. It decodes
// nothing and holds no text: each index gives the name "string" followed by that index.
namespace plotterREClib
{
    internal static class EncodedStringStore
    {
        public static string LookupString(int index)
        {
            return "string" + index;
        }
    }
}
