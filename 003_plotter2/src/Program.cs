using System;
using System.Windows.Forms;

namespace plotter2
{
  static class Program
  {
    [STAThread]
    static void Main()
    {
      Application.EnableVisualStyles();
      Application.SetCompatibleTextRenderingDefault(false);
      Application.Run(new Form1());
      // Form1's server thread is a background thread, so closing the window ends the process. Mono
      // waits for it instead: Exit ends it here.
      Environment.Exit(0);
    }
  }
}
