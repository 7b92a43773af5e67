// Stand-in for Windows' cmd.exe, as far as 004's cAgentControl uses it:
// "cmd.exe /c RunAgent.bat debug <agent.cfg>". Runs the command lines of the named batch file (rem
// and echo lines skipped; %* replaced by the arguments) one after another, waiting for each. Files
// are looked for in the current folder, then along PATH.
// Windows names a process after its image ("agent" for agent.exe, which cAgentControl kills by
// name); Mono names every managed process after its runtime. So a managed X.exe is run through a
// copy of the Mono runtime named X beside it (made on first use). Mono starts this stand-in with the
// runtime of the program that calls it, under that program's name: it goes on in the same process
// (exec) in such a copy named cmd.
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace CmdStandIn
{
    public static class Program
    {
        [DllImport("libc")]
        static extern int execv(string path, string[] argv);

        public static int Main(string[] args)
        {
            if (Environment.OSVersion.Platform == PlatformID.Unix && Path.GetFileName(Process.GetCurrentProcess().MainModule.FileName) != "cmd")
            {
                string self = typeof(Program).Assembly.Location, image = Image(self);
                execv(image, new[] { image, self }.Concat(args).Concat(new string[] { null }).ToArray());
            }

            int c = Array.FindIndex(args, a => a.Equals("/c", StringComparison.OrdinalIgnoreCase));
            if (c < 0 || c + 1 >= args.Length)
            {
                Console.Error.WriteLine("usage: cmd /c <file> [arguments]");
                return 1;
            }
            string[] rest = args.Skip(c + 2).ToArray();
            string file = Find(args[c + 1]);
            if (file == null)
            {
                Console.Error.WriteLine("'{0}' is not recognized as a command or batch file.", args[c + 1]);
                return 9009;
            }
            int code = 0;
            foreach (string raw in File.ReadAllLines(file))
            {
                string line = raw.Trim().TrimStart('@');
                string word = line.Split(' ')[0].ToLowerInvariant();
                if (line.Length == 0 || word == "rem" || word == "echo")
                    continue;
                line = line.Replace("%*", string.Join(" ", rest.Select(Quote)));
                int sp = line.IndexOf(' ');
                string prog = sp < 0 ? line : line.Substring(0, sp);
                string progArgs = sp < 0 ? "" : line.Substring(sp + 1).Trim();
                string path = Find(prog);
                if (path == null)
                {
                    Console.Error.WriteLine("'{0}' is not recognized as a command or batch file.", prog);
                    code = 9009;
                    continue;
                }
                code = Run(path, progArgs);
            }
            return code;
        }

        static int Run(string path, string arguments)
        {
            if (Environment.OSVersion.Platform == PlatformID.Unix && path.EndsWith(".exe", StringComparison.OrdinalIgnoreCase))
            {
                arguments = Quote(path) + " " + arguments;
                path = Image(path);
            }
            var info = new ProcessStartInfo(path, arguments) { UseShellExecute = false };
            using (Process p = Process.Start(info))
            {
                p.WaitForExit();
                return p.ExitCode;
            }
        }

        /// <summary>The copy of the runtime named after the managed X.exe at path: X beside it.</summary>
        static string Image(string path)
        {
            string image = path.Substring(0, path.Length - 4);
            if (!File.Exists(image))
            {
                // Copied under a private name, then renamed: programs started side by side
                // never run a half-written copy.
                string part = image + "." + Process.GetCurrentProcess().Id;
                File.Copy(Process.GetCurrentProcess().MainModule.FileName, part);
                try { File.Move(part, image); }
                catch (IOException) { File.Delete(part); }
            }
            return image;
        }

        static string Find(string name)
        {
            name = name.Replace('\\', Path.DirectorySeparatorChar);
            if (File.Exists(name)) return Path.GetFullPath(name);
            if (Path.IsPathRooted(name)) return null;
            foreach (string dir in (Environment.GetEnvironmentVariable("PATH") ?? "").Split(Path.PathSeparator))
            {
                if (dir.Length > 0 && File.Exists(Path.Combine(dir, name)))
                    return Path.Combine(dir, name);
            }
            return null;
        }

        static string Quote(string arg)
        {
            return arg.Length == 0 || arg.Contains(" ") ? "\"" + arg + "\"" : arg;
        }
    }
}
