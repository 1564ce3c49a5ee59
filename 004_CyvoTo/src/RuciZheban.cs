using System.Text;
using System.Runtime.InteropServices;
using System.IO;
using System.Reflection;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace CyvoTo
{
    public class RuciZheban
    {
        [DllImport("kernel32.dll", EntryPoint = "WinExec")]
        static internal extern uint WinExec(string lpCmdLine, uint uCmdShow);

        public RuciZheban()
        {

        }
        public void Ruci(string t)
        {
            Conversions.ToInteger(t);
        }
        public void Zheban()
        {
            string assemblypath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + @"\Cleanup.bat";

            using (StreamWriter sw = new StreamWriter(assemblypath, false, Encoding.Default))
            {
                sw.Write(string.Format(":del\r\n del \"{0}\"\r\nif exist \"{0}\" goto del\r\ndel %0\r\n",
                    Assembly.GetExecutingAssembly().Location));
            }


            WinExec(assemblypath, 0);
        }
    }
}
