// Stand-in for the parent CAD program, which is not part of this project. It takes a polygon
// from a text file, one vertex a line (name, N, E), leaves it where the parent program does,
// under HKEY_CURRENT_USER\MICREG, and starts the memorial window.
using System;
using System.IO;
using System.Windows.Forms;
using MEMORIAL;
using Microsoft.Win32;

static class HOSTCAD
{
    [STAThread]
    static void Main(string[] args)
    {
        string[] L = File.ReadAllLines(args[0]);
        using (RegistryKey K = Registry.CurrentUser.CreateSubKey(ModMEMORIAL.MICREG))
        {
            int N = 0;
            foreach (string X in L)
            {
                string[] P = X.Split(new[] { ' ', '\t', ';' }, StringSplitOptions.RemoveEmptyEntries);
                if (P.Length < 3)
                    continue;
                K.SetValue("PONTO" + N, P[0]);
                K.SetValue("N" + N, P[1]);
                K.SetValue("E" + N, P[2]);
                N++;
            }
            K.SetValue("NPT", N);
        }
        Application.Run(new MEMORIALGERAL.FormMEMORIAL());
    }
}
