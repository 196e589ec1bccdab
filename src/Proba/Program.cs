/*
 * Starts the Windows Forms message loop with a Proba form as the main window.
 */
using System;
using System.Windows.Forms;

namespace Pacientes
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.Run(new Proba());
        }
    }
}
