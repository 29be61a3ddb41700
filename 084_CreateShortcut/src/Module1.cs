/*
 * Creates or removes Windows shortcuts for a fixed set of programs, driven by one command-line
 * argument whose fields are separated by '/'. Main splits and trims that argument, then picks a
 * mode by field count. Four fields create start-menu shortcuts in an existing subfolder of lnkDir
 * plus one desktop shortcut. Three fields starting with "delete" remove them, and a single "help"
 * prints usage. Each shortcut is made by CreateShortcut, which creates an empty file, opens it
 * through the Shell32 COM namespace as a link, fills it in and saves it. Main returns void, so the
 * outcome shows only in console output.
 */
using System;
using System.IO;
using Microsoft.VisualBasic;

namespace CreateShortcut
{
    internal static class Module1
    {
        /// <summary>
        /// The Shell32 COM objects created in CreateShortcut are apartment-threaded, so the main
        /// thread is marked as a single-threaded apartment.
        /// </summary>
        [STAThread()]
        public static void Main()
        {
            string[] args_arr = null;
            // Index 0 holds the program path, so one user argument gives a length of 2. Quoting
            // the whole argument keeps spaces inside paths from splitting it into more arguments.
            string[] args = System.Environment.GetCommandLineArgs();
            char[] ch = null;
            // exactly 2 arguments please, including the program itself
            if (args.Length == 2)
            {
                // split up arguments to obtain single fields
                args_arr = args[1].Split('/');
            }
            else
            {
                Console.Error.WriteLine("ERROR: invalid number of arguments!");
                Console.Error.WriteLine("Type 'CreateShortcut help' to view usage!");
            }

            // process arguments, if any
            if (args_arr != null)
            {
                // trim start and end of any item
                ch = new char[] { ' ', '"' };
                // Trim removes only leading and trailing spaces and double quotes of each field,
                // so " C:\Prog Files " becomes "C:\Prog Files" with its inner space kept. Because
                // '/' is the separator, no field can itself contain one.
                int last_idx = (args_arr.Length - 1);
                for (int i = 0; i <= last_idx; i++)
                {
                    args_arr[i] = args_arr[i].Trim(ch);
                }
                ch = null;

                // exactly 4 args_arr-items please
                if (args_arr.Length == 4)
                {
                    // check for valid paths
                    if (Directory.Exists(args_arr[1]) && Directory.Exists(args_arr[2]))
                    {
                        // The two arrays are parallel: entry i of the program names pairs with
                        // entry i of the shortcut names. The loop bound comes from the program
                        // array and indexes both, so they must stay the same length.
                        string[] CALLARO_programs_arr = new string[] {
                            "VOKSERVER.Exe", "VOKPRO.Exe", "VOKLIGHT.Exe", "CALLARO_Editor.exe"
                        };
                        string[] CALLARO_shortcuts_arr = new string[] {
                            "CALLARO Server-RT", "CALLARO Pro-RT", "CALLARO Light-RT", "CALLARO Editor"
                        };
                        // Start-menu shortcuts go into an existing CALLARO subfolder of lnkDir. This
                        // code does not create that folder.
                        string CALLARO_dir = Path.Combine(args_arr[2], "CALLARO");
                        string app_src = string.Empty;
                        string app_tgt = string.Empty;

                        Console.WriteLine();
                        // If the subfolder is missing, none of the four shortcuts is attempted,
                        // but the desktop shortcut below still is.
                        if (Directory.Exists(CALLARO_dir))
                        {
                            int last_prog_idx = (CALLARO_programs_arr.Length - 1);
                            for (int i = 0; i <= last_prog_idx; i++)
                            {
                                // Source is AppDir joined with the program file name, and target
                                // is the subfolder joined with the shortcut name plus ".lnk".
                                // Whether the executable exists is not checked before
                                // CreateShortcut is called.
                                app_src = Path.Combine(args_arr[1], CALLARO_programs_arr[i]);
                                app_tgt = Path.Combine(CALLARO_dir, CALLARO_shortcuts_arr[i] + ".lnk");

                                // Arguments and description are passed empty and AppDir is the
                                // working directory, so only the working directory and target path
                                // are set on the link.
                                if (CreateShortcut(app_tgt, app_src, string.Empty, string.Empty, args_arr[1]))
                                {
                                    Console.WriteLine("shortcut created:");
                                }
                                else
                                {
                                    // Only this header goes to standard error; the source and
                                    // target lines below go to standard output for both outcomes.
                                    Console.Error.WriteLine("ERROR: failed to create shortcut:");
                                }
                                Console.WriteLine("  -> source: " + app_src);
                                Console.WriteLine("  -> target: " + app_tgt);
                                Console.WriteLine();
                            }
                        }
                        else
                        {
                            Console.Error.WriteLine("ERRROR: failed to create shortcuts, folder does not exist: " + CALLARO_dir);
                        }
                        Console.WriteLine();

                        CALLARO_dir = null;
                        CALLARO_programs_arr = null;
                        CALLARO_shortcuts_arr = null;
                        app_src = null;
                        app_tgt = null;
                    }
                    else
                    {
                        // Each missing path is checked and reported on its own, so both can be
                        // listed in one run.
                        if (!Directory.Exists(args_arr[1]))
                        {
                            Console.Error.WriteLine("ERRROR: invalid path: " + args_arr[1]);
                        }

                        if (!Directory.Exists(args_arr[2]))
                        {
                            Console.Error.WriteLine("ERRROR: invalid path: " + args_arr[2]);
                        }
                    }

                    // The desktop shortcut is attempted independently of the start-menu branch, so
                    // it can still be created when lnkDir or its CALLARO subfolder is missing.
                    if (Directory.Exists(args_arr[1]) && Directory.Exists(args_arr[3]))
                    {
                        // The desktop shortcut uses the same file name as the last start-menu
                        // shortcut. The delete branch looks for exactly this name on the desktop.
                        string CALLARO_editor_src = Path.Combine(args_arr[1], "CALLARO_Editor.exe");
                        string CALLARO_editor_tgt = Path.Combine(args_arr[3], "CALLARO Editor.lnk");

                        if (CreateShortcut(CALLARO_editor_tgt, CALLARO_editor_src, string.Empty, string.Empty, args_arr[1]))
                        {
                            Console.WriteLine("shortcut created:");
                        }
                        else
                        {
                            Console.Error.WriteLine("ERROR: failed to create shortcut:");
                        }
                        Console.WriteLine("  -> source: " + CALLARO_editor_src);
                        Console.WriteLine("  -> target: " + CALLARO_editor_tgt);

                        CALLARO_editor_src = null;
                        CALLARO_editor_tgt = null;
                    }
                    else
                    {
                        if (!Directory.Exists(args_arr[1]))
                        {
                            Console.Error.WriteLine("ERRROR: invalid path: " + args_arr[1]);
                        }

                        if (!Directory.Exists(args_arr[3]))
                        {
                            Console.Error.WriteLine("ERRROR: invalid path: " + args_arr[3]);
                        }
                    }
                }
                // only one item
                else if (args_arr.Length == 1)
                {
                    // The third argument true makes the comparison case-insensitive, so "HELP"
                    // also prints usage.
                    if (string.Compare(args_arr[0], "help", true) == 0)
                    {
                        PrintUsage();
                    }
                    else
                    {
                        Console.Error.WriteLine("ERROR: invalid number of arguments!");
                        Console.Error.WriteLine("Type 'CreateShortcut help' to view usage!");
                    }
                }
                // deletion of shortcuts
                else if (args_arr.Length == 3)
                {
                    // This comparison is case-sensitive, so "Delete/..." fails and falls through
                    // to the invalid-number message. In this mode lnkDir is field 1 and the
                    // desktop folder is field 2, unlike the create form where they are fields 2
                    // and 3. Example: "delete/C:\Menu/C:\Desktop" splits into three fields.
                    if (string.Compare(args_arr[0], "delete") == 0)
                    {
                        // Both the CALLARO start-menu folder and the desktop folder must exist
                        // before anything is deleted.
                        if (Directory.Exists(Path.Combine(args_arr[1], "CALLARO")) && Directory.Exists(args_arr[2]))
                        {
                            Console.WriteLine("deleting startmenu-folder");
                            try
                            {
                                // Recursive delete removes the CALLARO folder with every shortcut in
                                // it, not just the four created above. Failures are reported and
                                // deletion continues.
                                Directory.Delete(Path.Combine(args_arr[1], "CALLARO"), true);
                            }
                            catch (Exception)
                            {
                                // The exception is swallowed after this message, so the desktop
                                // shortcut is still handled even when the folder could not be
                                // removed.
                                Console.Error.WriteLine("unable to delete startmenu-folder");
                            }

                            string delete_CALLARO_Editor = Path.Combine(args_arr[2], "CALLARO Editor.lnk");
                            // A missing desktop shortcut is reported on standard output as
                            // information rather than as an error.
                            if (File.Exists(delete_CALLARO_Editor))
                            {
                                Console.WriteLine("deleting 'CALLARO Editor' desktop-shortcut");
                                try
                                {
                                    File.Delete(delete_CALLARO_Editor);
                                }
                                catch (Exception)
                                {
                                    Console.Error.WriteLine("error deleting 'CALLARO Editor' desktop-shortcut");
                                }
                            }
                            else
                            {
                                Console.WriteLine("'CALLARO Editor' desktop-shortcut doesn't exist");
                            }

                            delete_CALLARO_Editor = null;
                        }
                        else
                        {
                            if (!Directory.Exists(Path.Combine(args_arr[1], "CALLARO")))
                            {
                                Console.Error.WriteLine("ERRROR: invalid path: " + Path.Combine(args_arr[1], "CALLARO"));
                            }

                            if (!Directory.Exists(args_arr[2]))
                            {
                                Console.Error.WriteLine("ERRROR: invalid path: " + args_arr[2]);
                            }
                        }
                    }
                    else
                    {
                        Console.Error.WriteLine("ERROR: invalid number of arguments!");
                        Console.Error.WriteLine("Type 'CreateShortcut help' to view usage!");
                    }
                }
                else
                {
                    Console.Error.WriteLine("ERROR: invalid number of arguments!");
                    Console.Error.WriteLine("Type 'CreateShortcut help' to view usage!");
                }
            }
            else
            {
                Console.Error.WriteLine("ERROR: invalid number of arguments!");
                Console.Error.WriteLine("Type 'CreateShortcut help' to view usage!");
            }

            args = null;
            args_arr = null;
        }

        /// <summary>
        /// Determines whether or not the current user has admin privileges.
        /// </summary>
        /// <returns>True if the current user has admin privileges; false otherwise.</returns>
        private static bool CurrentUserHasAdminPrivileges()
        {
            // The null check short-circuits, so IsInRole is asked only when a principal is
            // present; with none, the result is false.
            return global::CreateShortcut.My.MyProject.User.CurrentPrincipal != null && global::CreateShortcut.My.MyProject.User.CurrentPrincipal.IsInRole("544");
        }

        /// <summary>
        /// The usage lines list the fields in the positional order Main reads after splitting on
        /// '/'.
        /// </summary>
        private static void PrintUsage()
        {
            Console.WriteLine();
            Console.WriteLine("**************************************");
            Console.WriteLine("*********** CreateShortcut ***********");
            Console.WriteLine("********\t\t      ********");
            Console.WriteLine("******** Copyright LANNETEC GMBH ********");
            Console.WriteLine("********   Example Street 1   ********");
            Console.WriteLine("********   D-00000 Sampleton  ********");
            Console.WriteLine("*********                    *********");
            Console.WriteLine("**************************************");
            Console.WriteLine();
            Console.WriteLine("USAGE:");
            Console.WriteLine("CreateShortcut.exe \"[CALLARO_Lock]/[AppDir]/[lnkDir]/[DesktopDir]\"");
            Console.WriteLine("CreateShortcut.exe \"delete/[lnkDir]/[DesktopDir]\"");
            Console.WriteLine("CreateShortcut.exe help");
            Console.WriteLine();
            Console.WriteLine("[CALLARO_Lock]    : 'HardLock' or 'SoftLock'");
            Console.WriteLine("[AppDir]  :  Application-Directory");
            Console.WriteLine("[lnkDir]  :  Shortcut-Directory");
            Console.WriteLine("[DesktopDir]  :  Desktop-Directory");
            Console.WriteLine();
        }


        /// <summary>
        /// Creates a windows-shortcut at the location and file specified by sLinkFile, which can be executed using Start-Menu -> Run..., the path to the program.exe must
        /// be specified by sTargetFile. Furthermore sArgument may contain an optional run argument for a program and sWorkingDir contains the dir which 
        /// will be set as the working directory of the process to be executed.
        /// </summary>
        /// <param name="sLinkFile">location and filename for it's creation and execution</param>
        /// <param name="sTargetFile">location of the executable program</param>
        /// <param name="sArguments">optional arguments, none by default</param>
        /// <param name="sDescription">optional description, none by default</param>
        /// <param name="sWorkingDir">location of working directory for the process to be execxuted</param>
        /// <returns>true, if successful</returns>
        private static bool CreateShortcut(string sLinkFile, string sTargetFile, string sArguments = "", string sDescription = "", string sWorkingDir = "")
        {
            try
            {
                Shell32.Shell oShellObject;
                // The shell object gives access to folder namespaces, through which the link file
                // is opened as a shell item.
                oShellObject = new Shell32.ShellClass();

                // The shell addresses items by folder and then by name, so the link path is split
                // into its directory and its file name.
                string sTargetPath = Path.GetDirectoryName(sLinkFile);
                string sTargetName = Path.GetFileName(sLinkFile);
                // FreeFile returns the next unused file number. The checked cast throws if that
                // number does not fit a short, and the catch below turns that into false.
                short iFileNumber = checked((short)FileSystem.FreeFile());
                Shell32.ShellLinkObject oFolderItem;
                // Opening in Output mode creates an empty file, or truncates an existing one, and
                // it is closed at once. The file must exist so the Items().Item lookup below can
                // find it by name.
                FileSystem.FileOpen(iFileNumber, sLinkFile, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1);
                FileSystem.FileClose(iFileNumber);
                Shell32.Folder oFolder;
                // If the folder or item cannot be resolved, a null result makes the next line
                // throw, which the catch handles.
                oFolder = oShellObject.NameSpace(sTargetPath);
                // GetLink returns the found item as a link object whose properties can be set and
                // then written back to the same file.
                oFolderItem = (Shell32.ShellLinkObject)oFolder.Items().Item(sTargetName).GetLink;
                // User might have provided additional parameter.
                if (sArguments.Length > 0)
                {
                    oFolderItem.Arguments = sArguments;
                }

                // If they specified a description, update that as well.
                if (sDescription.Length > 0)
                {
                    oFolderItem.Description = sDescription;
                }

                // If they specified a working directory, update that as well.
                if (sWorkingDir.Length > 0)
                {
                    oFolderItem.WorkingDirectory = sWorkingDir;
                }
                // The target path is assigned unconditionally, unlike the optional fields above,
                // and it is set right before saving so the saved link points at sTargetFile.
                oFolderItem.Path = sTargetFile;
                // Save with Missing.Value writes the link back to the file it was loaded from,
                // which is sLinkFile.
                oFolderItem.Save(System.Reflection.Missing.Value);
                oFolderItem = null;
                oFolder = null;
                oShellObject = null;
                return true;
            }
            catch (Exception)
            {
                // After a failure the file at sLinkFile may be empty or incomplete, so it is
                // deleted to leave no broken shortcut behind. This also applies to a file that
                // existed there before the call.
                if (File.Exists(sLinkFile) == true)
                {
                    FileSystem.Kill(sLinkFile);
                }
                return false;
            }
        }
    }
}
