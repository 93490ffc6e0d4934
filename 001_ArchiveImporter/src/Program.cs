/*
 * Starts the WinForms message loop with Form1 as its main window.
 */
using System;
using System.Windows.Forms;

namespace Archive_Importer
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.Run(new Form1());
        }
    }
}
