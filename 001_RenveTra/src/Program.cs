using System;
using System.Windows.Forms;

namespace RenveTra
{
    static class Program
    {
        /// <summary>
        /// Ponto de entrada: RenveTra.exe &lt;banco&gt; &lt;senha do root do MySQL&gt;
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new BackupTaskFrm(args.Length > 0 ? args[0] : "", args.Length > 1 ? args[1] : ""));
        }
    }
}
