// Stand-in for the hidden constant table that BaseForm reads its layout numbers from. It decodes
// nothing: it hands back plain layout values of this project's choosing for the indexes that
// BaseForm asks for (a 100 % column, a 20 px row, the 6 x 13 font scale and 150 x 150 sizes).
namespace plotterREClib
{
    internal static class ConstantTable
    {
        public static float GetFloat(int index)
        {
            switch (index)
            {
                case 0: return 100F;
                case 1: return 20F;
                case 2: return 6F;
                case 3: return 13F;
                default: return 0F;
            }
        }

        public static int GetInt(int index)
        {
            return 150;
        }
    }
}
