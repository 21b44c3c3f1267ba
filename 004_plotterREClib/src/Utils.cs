using System;
using System.Linq;
using System.Diagnostics;
using System.IO;
using System.Drawing;

namespace plotterREClib
{
    public class Utils
    {
        /// <summary>
        /// One shared generator is used so that calls close together do not get the same time-based
        /// seed.
        /// </summary>
        private static readonly Random _random = new Random();
        
        /// <summary>
        /// Returns a random color with sufficient luminance and contrast.
        /// Falls back to a predefined color when no candidate qualifies.
        /// </summary>
        /// <returns>Randomly generated or fallback color</returns>
        public static System.Drawing.Color GetRandomVisibleColor()
        {
            // Try to generate a visible color
            for (int attempts = 0; attempts < 10; attempts++)
            {
                // Generate values in range 50-200 (avoiding very light and very dark)
                int r = _random.Next(50, 200);
                // The upper bound of Next is exclusive, so each component is 50 to 199.
                int g = _random.Next(50, 200);
                int b = _random.Next(50, 200);
                
                // Compute luminance
                double luminance = (0.299 * r + 0.587 * g + 0.114 * b) / 255.0;
                
                // Ensures minimum contrast (avoid gray-ish colors)
                int maxComponent = Math.Max(r, Math.Max(g, b));
                int minComponent = Math.Min(r, Math.Min(g, b));
                int contrast = maxComponent - minComponent;
                
                // Accept if luminance reaches the threshold AND with good contrast
                if (luminance >= 0.5 && contrast >= 30)
                {
                    return System.Drawing.Color.FromArgb(r, g, b);
                }
            }
            
            // Safe fallback: predefined color
            return System.Drawing.Color.FromArgb(50, 50, 0);
        }
        
        /// <summary>Restarts the application without arguments.</summary>
        public static void RestartApplication()
        {
            // The new instance starts before this one exits, so both run briefly; any
            // single-instance or port check will see the old one.
            Process.Start(System.Reflection.Assembly.GetEntryAssembly().Location);
            Environment.Exit(0);
        }
        
        /// <summary>Restarts the application preserving original arguments (e.g. -port).</summary>
        public static void RestartApplication(string[] args)
        {
            // Builds the .exe path (can be in bin/Debug or after build). The entry assembly, not the
            // process's main module, which under Mono is the runtime itself.
            string exePath = System.Reflection.Assembly.GetEntryAssembly().Location;

            // Reconstruct arguments if they exist
            if (args != null && args.Length > 0)
            {
                // Adds arguments separated by space
                string arguments = string.Join(" ", args.Select(a => a.Contains(" ") ? $"\"{a}\"" : a));
                Process.Start(exePath, arguments);
            }
            else
            {
                // Restart without arguments
                Process.Start(exePath);
            }

            // Exits with code 0 right after launching, without running form closing handlers.
            Environment.Exit(0);
        }

        /// <summary>Creates a valid JSON config file.</summary>
        public static void CreateConfigFile(string configFilePath)
        {
            // Default JSON content for config file
            string defaultJson = @"{
}";
            // An existing file is overwritten, and write failures such as a missing folder or
            // denied access are silently ignored.
            try
            {
                // Write JSON content to config file
                File.WriteAllText(configFilePath, defaultJson);
            }
            catch (Exception) { }
        }
    }
}
