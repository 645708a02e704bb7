/*
 * Sets Windows Forms rendering defaults, then runs Form1 as the main window until it closes.
 */
using System;
using System.Windows.Forms;

namespace bas_dmo1
{
    //---------------------
    //  Program: starts the demo window Form1
    //---------------------
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            // Must come before any window is created, or Windows Forms throws.
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new Form1());
        }
    }
}
