/*
 * Starts the application by running the memorial form on an STA thread.
 */
using System;
using System.Windows.Forms;

namespace MEMORIALGERAL
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.Run(new FormMEMORIAL());
        }
    }
}
