// vbnc stand-in: Mono's VBCodeProvider compiles by running "vbnc" from PATH, a compiler Debian no longer ships.
// This hands the same command line to the Roslyn Visual Basic compiler from NuGet (Microsoft.Net.Compilers.Toolset,
// tasks/netcore/bincore/vbc.dll, run with dotnet) against Mono's framework assemblies, with the compiler's usual
// default response file (vbc.rsp: framework references and imports) unless /noconfig is given. The compiler's
// messages ("file(line) : error BCnnnn: text") pass through for VBCodeProvider to read; the exit code is vbc's.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;

namespace Vbnc
{
    internal static class Program
    {
        private const string ToolsetVersion = "5.12.0";

        private static int Main(string[] args)
        {
            string monoLib = Path.GetDirectoryName(typeof(object).Assembly.Location);
            string packages = Environment.GetEnvironmentVariable("NUGET_PACKAGES");
            if (string.IsNullOrEmpty(packages))
                packages = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".nuget", "packages");
            string toolset = Path.Combine(packages, "microsoft.net.compilers.toolset", ToolsetVersion, "tasks");
            string vbc = Path.Combine(toolset, "netcore", "bincore", "vbc.dll");
            if (!File.Exists(vbc))
            {
                Console.WriteLine("vbnc : error BC2001: the Roslyn compiler was not found at " + vbc + " (run .ci/install/vbnc.sh)");
                return 1;
            }

            var vbcArgs = new List<string> { vbc, "/nologo", "/sdkpath:" + monoLib, "/libpath:" + Path.Combine(monoLib, "Facades") };
            string rsp = null;
            if (!args.Any(a => a.Equals("/noconfig", StringComparison.OrdinalIgnoreCase) || a.Equals("-noconfig", StringComparison.OrdinalIgnoreCase)))
            {
                rsp = DefaultResponseFile(Path.Combine(toolset, "net472", "vbc.rsp"), monoLib);
                if (rsp != null) vbcArgs.Add("@" + rsp);
            }
            vbcArgs.AddRange(args);

            try
            {
                var psi = new ProcessStartInfo("dotnet", string.Join(" ", vbcArgs.Select(Quote)))
                {
                    UseShellExecute = false,
                    RedirectStandardOutput = true,
                    RedirectStandardError = true,
                };
                using (Process p = Process.Start(psi))
                {
                    p.ErrorDataReceived += (s, e) => { if (e.Data != null) Console.Error.WriteLine(e.Data); };
                    p.BeginErrorReadLine();
                    string line;
                    while ((line = p.StandardOutput.ReadLine()) != null) Console.WriteLine(line);
                    p.WaitForExit();
                    return p.ExitCode;
                }
            }
            finally
            {
                if (rsp != null) File.Delete(rsp);
            }
        }

        /// <summary>The compiler's default vbc.rsp, less the references Mono does not have.</summary>
        private static string DefaultResponseFile(string source, string monoLib)
        {
            if (!File.Exists(source)) return null;
            var lines = File.ReadAllLines(source)
                .Select(l => l.Trim())
                .Where(l => l.Length > 0 && !l.StartsWith("#"))
                .Where(l => !l.StartsWith("/r:", StringComparison.OrdinalIgnoreCase) || File.Exists(Path.Combine(monoLib, l.Substring(3))));
            string path = Path.Combine(Path.GetTempPath(), "vbnc-" + Guid.NewGuid().ToString("N") + ".rsp");
            File.WriteAllLines(path, lines, new UTF8Encoding(false));
            return path;
        }

        private static string Quote(string arg)
        {
            if (arg.Length > 0 && arg.IndexOfAny(new[] { ' ', '\t', '"' }) < 0) return arg;
            return "\"" + arg.Replace("\"", "\\\"") + "\"";
        }
    }
}
