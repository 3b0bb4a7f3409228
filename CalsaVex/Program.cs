using System;
using System.Windows.Forms;

namespace CalsaVex
{
    static class Program
    {
        /// <summary>
        /// The licence viewer's start: runs the main form.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new frmMain());
        }
    }
}
