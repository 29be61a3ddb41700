/*
 * Registers or removes Windows compatibility-layer entries under HKLM AppCompatFlags\Layers for
 * five fixed executable names inside a directory given as the single command-line argument. Main
 * prints a banner, checks the argument and turns it into a path ending in a directory separator.
 * It then picks a mode: an argument starting with \DELETE sends each full path to DeleteKey, and
 * otherwise, if the directory exists, each path goes to CreateCompatibilityEntry. Both helpers
 * open the same Layers key, use the full executable path as the value name, report the outcome on
 * the console and catch every exception, so one failing name does not stop the rest.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.Win32;
using System;
using System.IO;

namespace SetCompatibility {
    [StandardModule()]
    sealed class Module1 {
        [STAThread()]
        public static void Main() {
            string[] CmdArgs = Environment.GetCommandLineArgs();
            Console.WriteLine();
            Console.WriteLine("**************************************");
            Console.WriteLine("*********** SetCompatibility ***********");
            Console.WriteLine("********\t\t      ********");
            Console.WriteLine("******** Copyright " + "SAMPLE CORP" + " ********");
            Console.WriteLine("********  Sample Street 1     ********");
            Console.WriteLine("********     00000 Sampletown ********");
            Console.WriteLine("*********                    *********");
            Console.WriteLine("**************************************");
            Console.WriteLine();
            Console.WriteLine();

            // GetCommandLineArgs puts the program path at index 0, so exactly one user argument
            // gives a length of 2; any other count prints the usage text and exits.
            if (CmdArgs.Length != 2) {
                Console.WriteLine("USAGE:");
                Console.WriteLine("SetCompatibility.exe \"Path to CALLARO\"");
                Console.WriteLine();
                Console.WriteLine("**************************************");
                Console.WriteLine();
                return;
            }

            Console.WriteLine();
            Console.WriteLine("**************************************");


            string strPathpvt = "";
            if (CmdArgs.Length > 0) {
                // Quotes are stripped and whitespace trimmed, so "C:\App " becomes C:\App before
                // the separator is appended.
                strPathpvt = CmdArgs[1].ToString().Replace("\"", "").Trim();
            }

            // last char must be slash
            if (Strings.Right(strPathpvt, 1) != Path.DirectorySeparatorChar.ToString()) {
                strPathpvt = strPathpvt + Path.DirectorySeparatorChar;
            }

            // The delete switch is matched case-insensitively on the first seven characters. For
            // \delete C:\App the path becomes \delete C:\App\, and upper-casing, removing \DELETE
            // and trimming leaves C:\APP\. Registry value names are case-insensitive, so the
            // upper-cased names still match. The directory is not checked in this mode.
            if (Strings.Left(strPathpvt.ToUpper(), 7) == @"\DELETE") {
                strPathpvt = strPathpvt.ToUpper().Replace(@"\DELETE", "").Trim();
                DeleteKey(strPathpvt + "VOKSERVER.EXE");
                DeleteKey(strPathpvt + "VOKPRO.EXE");
                DeleteKey(strPathpvt + "VOKPROD.EXE");
                DeleteKey(strPathpvt + "VOKLIGHT.EXE");
                DeleteKey(strPathpvt + "VOKLIGHTD.EXE");
                Console.WriteLine("all keys removed for " + strPathpvt);
                return;
            }

            if (Directory.Exists(strPathpvt)) {
                CreateCompatibilityEntry(strPathpvt + "VOKSERVER.EXE");
                CreateCompatibilityEntry(strPathpvt + "VOKPRO.EXE");
                CreateCompatibilityEntry(strPathpvt + "VOKPROD.EXE");
                CreateCompatibilityEntry(strPathpvt + "VOKLIGHT.EXE");
                CreateCompatibilityEntry(strPathpvt + "VOKLIGHTD.EXE");
            } else {
                Console.WriteLine("directory did not exist :" + strPathpvt);
            }
        }

        private static void DeleteKey(string FileName) {
            try {
                // The key is opened writable because DeleteValue needs write access. DeleteValue
                // throws when the value is absent, and that exception is reported by the catch
                // below.
                RegistryKey Sk = Registry.LocalMachine.OpenSubKey(@"Software\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Layers", true);
                if (Sk != null) {
                    Sk.DeleteValue(FileName);
                } else {
                    Console.WriteLine("can't open key and remove " + FileName);
                }
                Console.WriteLine("UnSet Compatibility for " + FileName);
            } catch (Exception ex) {
                Console.WriteLine("exception at " + FileName + " " + ex.ToString());
            }
        }

        private static void CreateCompatibilityEntry(string FileName) {

            // Writing under HKLM needs administrator rights. Any failure here, including a denied
            // write, is caught and reported as in DeleteKey.
            try {
                RegistryKey Sk = Registry.LocalMachine.OpenSubKey(@"Software\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Layers", true);
                if (Sk != null) {
                    // The data is a space-separated list of compatibility layers: Windows XP SP3
                    // mode plus run as administrator.
                    Sk.SetValue(FileName, "WINXPSP3 RUNASADMIN");
                } else {
                    // When Layers does not exist yet, it is created under the writable
                    // AppCompatFlags key and reopened for writing before the value is set.
                    Sk = Registry.LocalMachine.OpenSubKey(@"Software\Microsoft\Windows NT\CurrentVersion\AppCompatFlags", true);
                    Sk.CreateSubKey("Layers");
                    RegistryKey Skk = Registry.LocalMachine.OpenSubKey(@"Software\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Layers", true);
                    Skk.SetValue(FileName, "WINXPSP3 RUNASADMIN");
                }
                Console.WriteLine("Set Compatibility for " + FileName);
            } catch (Exception ex) {
                Console.WriteLine("exception at " + FileName + " " + ex.ToString());
            }
        }
    }
}
