/*
 * Runs the built RegistryFix.exe under mono in a fresh temporary folder that holds only the listed
 * folders and empty files, with stubs/ placed first on PATH so the program's tool calls are
 * written to registry.log. Each test compares those logged lines, in order, with the calls it
 * expects.
 */
using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace RegistryFix.Tests
{
    public class ProgramTests
    {
        /// <summary>
        /// Under mono on Unix, backslashes are not separators, so each of these paths becomes one
        /// folder literally named this way inside the temp root.
        /// </summary>
        const string X86 = "C:\\Program Files (x86)\\syreZo";
        const string X64 = "C:\\Program Files\\syreZo";
        const string RegAsmDir = "C:\\WINDOWS\\Microsoft.NET\\Framework\\v2.0.50727";

        // Lays out a stand-in Windows tree in a new folder, runs RegistryFix.exe there under mono
        // with stubs/ first on PATH, and returns what the stand-in tools logged.
        static string[] Run(string[] folders, string[] files)
        {
            // A random name keeps runs apart. If the exit code is nonzero, the assertion at 45
            // throws before the delete at 49, so the folder stays in place.
            string root = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(root);
            foreach (string folder in folders)
                Directory.CreateDirectory(Path.Combine(root, folder));
            foreach (string file in files)
                File.WriteAllText(Path.Combine(root, file), "");
            string stubs = AppDomain.CurrentDomain.BaseDirectory;
            // Walks up from the test output folder to the first parent that contains stubs/. If no
            // parent has one, GetDirectoryName eventually returns null and Path.Combine throws.
            while (!Directory.Exists(Path.Combine(stubs, "stubs")))
                stubs = Path.GetDirectoryName(stubs);
            stubs = Path.Combine(stubs, "stubs");
            // regasm is copied only when the test creates RegAsmDir, so tests without that folder
            // have no regasm to call.
            if (Directory.Exists(Path.Combine(root, RegAsmDir)))
            {
                // Directory.Exists reads the backslash path literally; Process.Start reads it with slashes.
                File.Copy(Path.Combine(stubs, "regasm.exe"), Path.Combine(root, RegAsmDir, "regasm.exe"));
                string started = Path.Combine(root, RegAsmDir.Replace('\\', '/'));
                Directory.CreateDirectory(started);
                File.Copy(Path.Combine(stubs, "regasm.exe"), Path.Combine(started, "regasm.exe"));
            }

            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RegistryFix.exe") + "\"");
            start.UseShellExecute = false;
            start.WorkingDirectory = root;
            // The colon is the Unix PATH separator.
            start.EnvironmentVariables["PATH"] = stubs + ":" + Environment.GetEnvironmentVariable("PATH");
            using (Process process = Process.Start(start))
            {
                process.WaitForExit();
                Assert.Equal(0, process.ExitCode);
            }
            string log = Path.Combine(root, "registry.log");
            // A missing log yields an empty array, which is what the empty-result tests expect.
            string[] lines = File.Exists(log) ? File.ReadAllLines(log) : new string[0];
            Directory.Delete(root, true);
            return lines;
        }

        [Fact]
        public void RegistersEachFoundControlInListedOrderThenAsyncRater()
        {
            string[] lines = Run(
                new[] { "c:\\windows\\system32", "c:\\windows\\syswow64", "c:\\winnt\\system32", X64, RegAsmDir },
                new[] { "c:\\windows\\system32/msxml3.dll", "c:\\windows\\system32/comct332.ocx",
                        "c:\\windows\\syswow64/msxml3.dll", "c:\\winnt\\system32/scrrun.dll" });

            // comct332.ocx comes before msxml3.dll even though msxml3.dll was created first, so
            // the order comes from the program's list and not from file creation.
            Assert.Equal(new[] {
                "regsvr32 /s c:\\windows\\system32/comct332.ocx",
                "regsvr32 /s c:\\windows\\system32/msxml3.dll",
                "regsvr32 /s c:\\windows\\syswow64/msxml3.dll",
                "regsvr32 /s c:\\winnt\\system32/scrrun.dll",
                "regasm " + X64 + "/AsyncRater.dll" }, lines);
        }

        [Fact]
        public void X86ProgramFolderWinsWhenBothExist()
        {
            Assert.Equal(new[] { "regasm " + X86 + "/AsyncRater.dll" }, Run(new[] { X86, X64, RegAsmDir }, new string[0]));
        }

        [Theory]
        [InlineData(RegAsmDir)]
        [InlineData(X64)]
        public void NothingGoesToRegasmWhenAFolderIsMissing(string onlyFolder)
        {
            // With only RegAsmDir there is no program folder, and with only X64 there is no
            // regasm. Either way nothing is logged.
            Assert.Empty(Run(new[] { onlyFolder }, new string[0]));
        }
    }
}
