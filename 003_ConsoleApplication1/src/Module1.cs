/*
 * Prints the operating system version, runtime version, processor count and 32/64-bit status to
 * the console, then launches an external executable hidden with one argument and waits up to five
 * seconds for it. The second class holds registry key constants, fixed credential strings and ini
 * file names, and builds each ini path from the folder of the running assembly, which GetPath
 * derives and traces.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Diagnostics;

namespace ConsoleApplication1
{
    [StandardModule]
    internal sealed class Module1
    {
        [STAThread]
        public static void Main()
        {
            var oProc = new Process();

            Console.Write("Operating system version " + Environment.OSVersion.ToString() + "   ");
            // Prints the version as Major.Minor.MajorRevision.MinorRevision; the two revision
            // parts are 16-bit values, widened to int before conversion.
            Console.WriteLine(Conversions.ToString(Environment.OSVersion.Version.Major) + "." + Conversions.ToString(Environment.OSVersion.Version.Minor) + "." + Conversions.ToString((int)Environment.OSVersion.Version.MajorRevision) + "." + Conversions.ToString((int)Environment.OSVersion.Version.MinorRevision));
            Console.WriteLine("CLR version " + Environment.Version.ToString());
            Console.WriteLine("# of processors = " + Environment.ProcessorCount.ToString());
            if (Environment.Is64BitOperatingSystem)
            {
                Console.WriteLine("64 bit OS");
            }
            else
            {
                Console.WriteLine("32 bit OS");
            }
            if (Environment.Is64BitProcess)
            {
                Console.WriteLine("64 bit process");
            }
            else
            {
                Console.WriteLine("32 bit process");
            }

            oProc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            oProc.StartInfo.FileName = @"C:\wtemp\ExcelAddIn\ME4XL\InstallSamples\bin\InstallSamples.exe";
            oProc.StartInfo.Arguments = "/cplicloc";
            // The "runas" verb below only takes effect when the process starts through the shell,
            // so this must stay true.
            oProc.StartInfo.UseShellExecute = true;
            // A major version of 6 or higher requests elevation, which can show a consent prompt
            // before the process starts.
            if (Environment.OSVersion.Version.Major >= 6)
            {
                oProc.StartInfo.Verb = "runas";
            }
            oProc.Start();
            // Returns true only if the process exits within 5000 ms; Main ends either way and
            // leaves a still-running process alone.
            var flRun = oProc.WaitForExit(5000);
        }
    }

    public class InstallInfo
    {
        /// <summary>
        /// The trailing backslash lets callers append a subkey directly; GetRegPath returns this
        /// value.
        /// </summary>
        public const string regParent = "Software\\ValraRo\\";
        public const string regCompany = "ValraRo";
        public const string regSubkey = "ME Samples";
        public const string cstrLicenseLocation = "LicenseLocation";

        public static string GetPwd()
        {
            return "<PASSWORD>";
        }
        public static string GetSharedPwd()
        {
            return "<SHARED_PASSWORD>";
        }

        public static string GetIni()
        {
            var strFN = InstallInfo.GetPath() + "sample3e.ini";
            Trace.WriteLine("    Using " + strFN + " for main license.");
            Trace.Flush();
            return strFN;
        }
        /// <summary>
        /// Gives the same path as GetSharedIni, including its trace line.
        /// </summary>
        public static string GetIni2()
        {
            return InstallInfo.GetSharedIni();
        }
        public static string GetNetIni()
        {
            var strFN = InstallInfo.GetPath() + "sample3n.ini";
            Trace.WriteLine("    Using " + strFN + " for net license.");
            Trace.Flush();
            return strFN;
        }
        public static string GetSharedIni()
        {
            var strFN = InstallInfo.GetPath() + "sample3s.ini";
            Trace.WriteLine("    Using " + strFN + " for single license.");
            Trace.Flush();
            return strFN;
        }
        public static string GetRegPath()
        {
            return InstallInfo.regParent;
        }
        public static string GetPath()
        {

            var currentAssembly = System.Reflection.Assembly.GetExecutingAssembly();
            var strCodeBase = currentAssembly.CodeBase;
            Trace.WriteLine("        Found home at [" + strCodeBase + "]");
            Trace.Flush();
            // With no code base, a fixed install folder is returned instead of a derived one.
            if (strCodeBase == null)
                return @"\Program Files\ValraRo\ME4XL\";
            else
            {
                if (strCodeBase.StartsWith("file:///"))
                    strCodeBase = strCodeBase.Remove(0, 8);
                int nPos;
                // Adding 1 keeps the separator in the result and turns a missing separator (-1)
                // into 0; taking the larger of the two handles both slash styles.
                int nSlash = strCodeBase.LastIndexOf(@"\") + 1;
                int nSlash1 = strCodeBase.LastIndexOf(@"/") + 1;
                nPos = Math.Max(nSlash, nSlash1);
                strCodeBase = strCodeBase.Remove(nPos, strCodeBase.Length - nPos);
                return strCodeBase;
            }
        }

        /// <summary>
        /// Replaces characters that cannot appear in file names, e.g. "a:b/c[1]" becomes
        /// "a-b-c(1)"; null throws.
        /// </summary>
        public static string SafeName(string name)
        {
            if (name == null) throw new ArgumentNullException("name");
            string ret = name;
            ret = ret.Replace(":", "-");
            ret = ret.Replace("\\", "-");
            ret = ret.Replace("/", "-");
            ret = ret.Replace("?", "-");
            ret = ret.Replace("*", "-");
            ret = ret.Replace("[", "(");
            ret = ret.Replace("]", ")");
            return ret;
        }
    }
}
