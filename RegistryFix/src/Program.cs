/*
 * Silently registers a fixed list of COM controls and libraries, then one .NET assembly, by
 * launching system registration tools. Main builds three candidate system folders and passes each
 * control's full path to Register_Dll, which runs regsvr32 on it only if the file exists. After
 * that loop, RegisterAsyncRater finds the syreZo install folder and runs regasm on AsyncRater.dll
 * there. Each tool process is waited on before the next starts, so registrations run strictly one
 * after another.
 */
using System.IO;
using System.Diagnostics;
using System.Collections.Generic;
using System.Threading;

namespace RegistryFix
{
    class Program
    {
        static void Main(string[] args)
        {
            Thread.Sleep(1000);

            // Folders that don't exist are harmless because Register_Dll skips missing files;
            // where both system32 and syswow64 hold a copy, each copy is registered.
            List<string> sys = new List<string>();
            sys.Add("c:\\windows\\system32");
            sys.Add("c:\\windows\\syswow64");
            sys.Add("c:\\winnt\\system32");


            // A missing or failing file never stops the later files or folders.
            for (int i = 0; i < sys.Count; i++)
            {
                Register_Dll(Path.Combine(sys[i], "comct332.ocx"));
                Register_Dll(Path.Combine(sys[i], "comdlg32.ocx"));
                Register_Dll(Path.Combine(sys[i], "ieframe.dll"));
                Register_Dll(Path.Combine(sys[i], "mschrt20.ocx"));
                Register_Dll(Path.Combine(sys[i], "mscomct2.ocx"));
                Register_Dll(Path.Combine(sys[i], "mscomctl.ocx"));
                Register_Dll(Path.Combine(sys[i], "msdatgrd.ocx"));
                Register_Dll(Path.Combine(sys[i], "msflxgrd.ocx"));
                Register_Dll(Path.Combine(sys[i], "msinet.ocx"));
                Register_Dll(Path.Combine(sys[i], "msscript.ocx"));
                Register_Dll(Path.Combine(sys[i], "msstdfmt.dll"));
                Register_Dll(Path.Combine(sys[i], "msvbvm60.dll"));
                Register_Dll(Path.Combine(sys[i], "richtx32.ocx"));
                Register_Dll(Path.Combine(sys[i], "scrrun.dll"));
                Register_Dll(Path.Combine(sys[i], "tabctl32.ocx"));
                Register_Dll(Path.Combine(sys[i], "msxml3.dll"));
                Register_Dll(Path.Combine(sys[i], "QProGIF.ocx"));
            }

            // Runs only after every regsvr32 call has exited.
            RegisterAsyncRater();
        }
        /// <summary>
        /// Returns without doing anything for a missing file, and swallows any exception from
        /// starting the tool.
        /// </summary>
        private static void Register_Dll(string filePath)
        {
            if (!File.Exists(filePath))
            {
                return;
            }

            // Register Da Dll;
            try
            {
                // /s suppresses regsvr32's dialogs; the quotes keep a path with spaces as one
                // argument, e.g. /s "c:\windows\system32\msinet.ocx".
                string args = "/s \"" + filePath + "\"";

                Process reg = new Process();
                reg.StartInfo.FileName = "regsvr32.exe";
                reg.StartInfo.Arguments = args;
                reg.StartInfo.UseShellExecute = false;
                reg.StartInfo.CreateNoWindow = true;
                reg.StartInfo.RedirectStandardOutput = true;
                reg.Start();
                // The exit code is never read, so a failed registration looks the same as a
                // successful one.
                reg.WaitForExit();
                reg.Close();
            }
            catch
            {
            }
        }
        /// <summary>
        /// Prefers the Program Files (x86) folder, falls back to Program Files, and returns if
        /// neither exists.
        /// </summary>
        static void RegisterAsyncRater()
        {
            string foundPath = "C:\\Program Files (x86)\\syreZo";
            if (!Directory.Exists(foundPath))
            {
                foundPath = "C:\\Program Files\\syreZo";
                if (!Directory.Exists(foundPath))
                    return;
            }

            string regAsmPath = "C:\\WINDOWS\\Microsoft.NET\\Framework\\v2.0.50727";
            // Without this framework folder nothing is registered; unlike Register_Dll, an
            // exception from starting regasm is not caught here.
            if (Directory.Exists(regAsmPath))
            {
                string regAsmFileName = Path.Combine(regAsmPath, "regasm.exe");

                Process proc = new Process();
                proc.StartInfo.FileName = regAsmFileName;
                proc.StartInfo.Arguments = "\"" + Path.Combine(foundPath, "AsyncRater.dll") + "\"";

                proc.StartInfo.UseShellExecute = false;
                proc.StartInfo.CreateNoWindow = true;
                proc.StartInfo.RedirectStandardOutput = true;
                proc.Start();
                proc.WaitForExit();
                proc.Close();
            }
        }

    }
}
