using System.IO;

namespace RestartProbe
{
    // Writes its arguments to the file named first, then restarts itself once with the same arguments.
    public static class Program
    {
        public static void Main(string[] args)
        {
            File.AppendAllText(args[0], string.Join("|", args) + "\n");
            if (File.ReadAllLines(args[0]).Length == 1)
                plotterREClib.Utils.RestartApplication(args);
        }
    }
}
