/*
 * Runs Form1 as the main window on an STA thread.
 */
using System.Windows.Forms;

namespace AmplifierControl
{
    internal static class Program
    {
        [System.STAThread]
        private static void Main()
        {
            Application.Run(new Form1());
        }
    }
}
