/*
 * Keeps one XML version file per registered package under a shared folder in common application
 * data, and reads those files back to locate and launch the external update agent.
 * registerApplication replaces a package's file with a fresh one holding its name, version, path,
 * a single program entry and an optional copy list. getInstallationVersion parses such a file into
 * Package, Program and PostAction objects. ShowUpdateNotice asks the user, on the parent form's UI
 * thread, whether to update now, and LaunchUpdateAgent starts the agent executable found through
 * its own version file. Failures while registering, reading or launching are logged rather than
 * thrown, and callers get empty or false results.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;
using System.Diagnostics;
using System.Windows;
using System.Windows.Forms;

using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCode2;
using IxneLia.SharedCode2.AutoCloseMsgBox;
using AutoCloseMsgBox = IxneLia.SharedCode2.AutoCloseMsgBox;

namespace IxneLia.SharedCodeCS.UpdateAgentLib
{
    /// <summary>
    /// One program entry of a package, read from the attributes of a child element of Package.
    /// </summary>
    public class Program
    {
        public string Name;
        public string ServiceName;
        public Program()
        {
        }
    }
    /// <summary>
    /// In-memory form of one version file: the package's name, version and install path, its
    /// program entries, and the copy actions found in any CopyList.
    /// </summary>
    public class Package
    {
        public string Name;
        public string Version;
        public string Path;
        public List<Program> Programs = new List<Program>();
        public List<PostAction> PostAction = new List<PostAction>();
        public Package()
        {
        }
    }
    /// <summary>
    /// A directory pair read from or written to one item inside a CopyList element.
    /// </summary>
    public class PostAction
    {
        public string FromDir;
        public string ToDir;
        public PostAction()
        {
        }
    }

    public class UpdateAgentUtil
    {
        /// <summary>
        /// Each package's file lives here as its name plus ".xml", for example "UpdateAgent.xml"
        /// for the update agent itself.
        /// </summary>
        public static string VersionInfoPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\IxneLia\ApplicationVersion";
        /// <summary>
        /// Set by registerApplication just before createNewVersionInfoFile, which builds its file
        /// name from this field rather than from its own parameter, so that order must be kept.
        /// </summary>
        public static string _appTitle = "";

        public UpdateAgentUtil()
        {
        }
        /// <summary>
        /// Register Application with out service name
        /// </summary>
        /// <param name="appTitle"></param>
        /// <param name="patchversion"></param>
        /// <param name="appPath"></param>
        public static void registerApplication(string appTitle
                , string patchversion
                , string appPath, List<PostAction> copyList)
        {
            // The title also serves as the package name, and the service name is empty.
            registerApplication(appTitle, appTitle, patchversion, appPath, "", copyList);
        }
        /// <summary>
        /// Register Application with the service name
        /// </summary>
        /// <param name="appTitle"></param>
        /// <param name="patchversion"></param>
        /// <param name="appPath"></param>
        public static void registerApplication(string packageName, string appTitle
                , string patchversion
                , string appPath, string ServiceName)
        {
            // Passes no copy list, so the written file has an empty CopyList.
            registerApplication(packageName, appTitle, patchversion, appPath, ServiceName, null);
        }
        /// <summary>
        /// Nothing is written unless the title, version and path are all non-empty; the incomplete
        /// case is only logged. An existing file for the title is deleted first so the new one is
        /// written from scratch, and any exception, including one from directory creation, is
        /// logged and not rethrown.
        /// </summary>
        public static void registerApplication(string packageName, string appTitle
                , string patchversion
                , string appPath, string ServiceName, List<PostAction> copyList)
        {
            try
            {
                //Check for existing file            
                string file = Path.Combine(VersionInfoPath, appTitle + ".xml");
                _appTitle = appTitle;
                //Create a new file if not exists
                if (!String.IsNullOrEmpty(appTitle) && !String.IsNullOrEmpty(patchversion) && !String.IsNullOrEmpty(appPath))
                {
                    if (File.Exists(file))
                    {
                        File.Delete(file);
                    }
                    createNewVersionInfoFile(appTitle, patchversion, appPath, ServiceName, copyList);
                }
                else
                    Log.logEvent("NotEnoughInformation:-Application Title: " + appTitle + "Application Version: " + patchversion + "Application Path: " + appPath);
            }
            catch (Exception ex)
            {
                Log.logEvent("Error Occured while register the " + appTitle + ":" + ex.Message);
            }
        }

        /// <summary>
        /// Returns true when the user, or a timeout defaulting to Yes, chose to update;
        /// ignoreChecked carries the do-not-ask-again outcome decided in DisplayUpdateNotice.
        /// Because Invoke is synchronous, args holds the answer by the time DisplayUpdateNotice
        /// returns.
        /// </summary>
        public static bool ShowUpdateNotice(string appTitle, bool showIgnorePanel, bool defaultToYesBttn, System.Windows.Forms.Form parentForm, out bool ignoreChecked)
        {
            ignoreChecked = false;

            DisplayUpdateNoticeArgs args = new DisplayUpdateNoticeArgs();
            args.appTitle = appTitle;
            args.parentForm = parentForm;
            args.showIgnorePanel = showIgnorePanel;
            args.defaultToYesBttn = defaultToYesBttn;

            DisplayUpdateNotice(args);

            ignoreChecked = args.ignoreChecked;
            return args.updateApp;
        }

        // Launch the UpdateAgent with no passing arguments
        public static bool LaunchUpdateAgent()
        {
            return LaunchUpdateAgent(null);
        }



        /// <summary>
        /// Launch the UpdateAgent
        /// </summary>
        /// <param name="passingArguments"></param>
        /// <returns></returns>
        public static bool LaunchUpdateAgent(string passingArguments)
        {
            //  Read Path from the XML and append UpdateAgent 3.0
            Package p = new Package();
            p = getInstallationVersion("UpdateAgent");
            // Path is appended to directly, so it must end with a directory separator; for
            // example, a Path of "Agent\" gives "Agent\UpdateAgent3.exe". If the version file
            // could not be read, Path is null and the string is just the executable name, which
            // File.Exists resolves against the current directory.
            string UpdateAgentPath = p.Path + "UpdateAgent3.exe";

            if (passingArguments != null)
            {
                // The leading space separates the extra arguments from the application name, which
                // is always the first argument; with null, the command line is the name alone.
                passingArguments = " " + passingArguments;
            }

            if (UpdateAgentPath != null && File.Exists(UpdateAgentPath))
            {
                try
                {
                    Console.WriteLine("UpdateAgent Path: " + UpdateAgentPath);
                    Process proc = new Process();
                    ProcessStartInfo psi = new ProcessStartInfo(UpdateAgentPath, IxneLiaApplication.AppName + passingArguments);
                    proc.StartInfo = psi;
                    proc.Start();
                    // True means only that the process started, not that an update ran.
                    return true;
                }
                catch (Exception ex)
                {
                    Log.logEvent("Unable to launch Update Agent. " + ex.ToString());
                    return false;
                }
            }
            else
            {
                Log.logEvent("Update Agent Not Found.");
                return false;
            }
        }

        /// <summary>
        /// The file is named after the package, and only Package elements whose Name attribute
        /// equals that name are read; every child element of such a Package must carry Name and
        /// ServiceName attributes. Copy items come from every CopyList anywhere in the document. A
        /// missing file or attribute is logged and the partly filled Package is returned, so
        /// callers must allow for null fields.
        /// </summary>
        public static Package getInstallationVersion(string packgeName)
        {
            Package pkg = new Package();
            try
            {
                // Load version file
                XmlDocument doc = new XmlDocument();
                // With no resolver, external entities and DTDs referenced by the file are not
                // fetched.
                doc.XmlResolver = null;
                string file = Path.Combine(VersionInfoPath, packgeName + ".xml");
                doc.Load(file);

                XmlNodeList nodeList = doc.SelectNodes("//Package");
                foreach (XmlNode node in nodeList)
                {
                    if (node.Attributes["Name"].Value == packgeName)
                    {
                        pkg.Name = node.Attributes["Name"].Value.ToString();
                        pkg.Version = node.Attributes["Version"].Value.ToString();
                        pkg.Path = node.Attributes["Path"].Value.ToString();
                        XmlNodeList nodeProgramList = node.ChildNodes;
                        foreach (XmlNode programNode in nodeProgramList)
                        {
                            Program pg = new Program();
                            pg.Name = programNode.Attributes["Name"].Value.ToString();
                            pg.ServiceName = programNode.Attributes["ServiceName"].Value.ToString();
                            pkg.Programs.Add(pg);
                        }
                    }
                }
                XmlNodeList nodeList1 = doc.SelectNodes("//CopyList");
                foreach (XmlNode node in nodeList1)
                {
                    // Each child of a CopyList is one item whatever its element name, matching the
                    // numbered Item elements written by createNewVersionInfoFile.
                    XmlNodeList nodeCopyList1 = node.ChildNodes;
                    foreach (XmlNode copyNode in nodeCopyList1)
                    {
                        PostAction pg = new PostAction();
                        pg.FromDir = copyNode.Attributes["FromDir"].Value.ToString();
                        pg.ToDir = copyNode.Attributes["ToDir"].Value.ToString();

                        pkg.PostAction.Add(pg);
                    }
                }
            }
            catch (Exception ex)
            {
                Log.logEvent("Error Occured while get the Insatallation Version from " + packgeName + ".xml: " + ex.Message);
            }
           
            return pkg;
        }
        

        /// <summary>
        /// Carries the request into DisplayUpdateNotice and the answer back out across the Invoke
        /// call.
        /// </summary>
        private class DisplayUpdateNoticeArgs
        {
            public System.Windows.Forms.Form parentForm;
            public string appTitle = "";
            public bool showIgnorePanel = false;
            public bool ignoreChecked = false;
            public bool updateApp = false;
            public bool defaultToYesBttn = false;
        }
        private delegate void DisplayUpdateNoticeDel(DisplayUpdateNoticeArgs e);
        /// <summary>
        /// parentForm must be non-null, since its InvokeRequired is read first; when called from
        /// another thread, the method re-enters itself through Invoke on the form's thread.
        /// </summary>
        private static void DisplayUpdateNotice(DisplayUpdateNoticeArgs e)
        {
            if (e.parentForm.InvokeRequired)
            {
                DisplayUpdateNoticeDel proc = new DisplayUpdateNoticeDel(DisplayUpdateNotice);
                e.parentForm.Invoke(proc, new object[] { e });
            }
            else
            {
                AutoCloseMsgBox.Form f = new AutoCloseMsgBox.Form();
                f.Owner = e.parentForm;
                f.DialogType = AutoCloseMsgBox.DialogType.YesNo;
                f.IconType = AutoCloseMsgBox.IconType.Question;
                f.ShowFutureIgnorePanel = e.showIgnorePanel;
                f.FutureIgnoreText = "Do not ask me again for the remainder of this session.";
                f.Text = "Update Available";
                f.AutoCloseStartAt = 30;

                // Compose text
                f.QuestionText = "A new version of the " + e.appTitle + " software is available. \n" +
                   "It is highly recommended that you always update your  \n" +
                   "installation of " + e.appTitle + " to the latest version.\n\n" +
                   "Would you like to upgrade to the latest version of " + e.appTitle + "?\n" +
                   "If you choose 'Yes', the IxneLia Update Agent will now \n" +
                   "update " + e.appTitle + " automatically.";

                f.ClientSize = new System.Drawing.Size((int)380, (int)180);

                // defaultToYesBttn picks the FocusOnClose button and is read again in the timeout
                // cases below.
                if (e.defaultToYesBttn)
                {
                    f.FocusOnClose = AutoCloseMsgBox.FocusOnClose.PYesButton;
                }
                else
                {
                    f.FocusOnClose = AutoCloseMsgBox.FocusOnClose.PNoButton;
                }

                // The dialog is modal, so Result is final when the switch runs.
                f.ShowDialog();

                // YesAndFutureIgnore and NoAndFutureIgnore set ignoreChecked; PYes and PNo leave it clear. On a timeout,
                // updateApp follows defaultToYesBttn whichever timeout result came back, and only
                // PTimeoutNo sets ignoreChecked. Any other result leaves both false.
                switch (f.Result)
                {
                    case Result.YesAndFutureIgnore:
                        e.ignoreChecked = true;
                        e.updateApp = true;
                        break;
                    case Result.PYes:
                        e.ignoreChecked = false;
                        e.updateApp = true;
                        break;
                    case Result.NoAndFutureIgnore:
                        e.ignoreChecked = true;
                        e.updateApp = false;
                        break;
                    case Result.PNo:
                        e.ignoreChecked = false;
                        e.updateApp = false;
                        break;
                    case Result.PTimeoutYes:
                        if (e.defaultToYesBttn)
                        {
                            e.ignoreChecked = false;
                            e.updateApp = true;
                        }
                        else
                        {
                            e.ignoreChecked = false;
                            e.updateApp = false;
                        }
                        break;
                    case Result.PTimeoutNo:
                        if (e.defaultToYesBttn)
                        {
                            e.ignoreChecked = true;
                            e.updateApp = true;
                        }
                        else
                        {
                            e.ignoreChecked = true;
                            e.updateApp = false;
                        }
                        break;
                }
            }
        }
        /// <summary>
        /// Writes the skeleton VersionInfo, Packages, Package, Program, PostAction and CopyList
        /// elements with the first writer. When copy items exist, it reloads the file and appends
        /// numbered items. The file name comes from the static _appTitle rather than the appTitle
        /// parameter, and the folder is created first if it is missing.
        /// </summary>
        private static void createNewVersionInfoFile(string appTitle,
                                                     string patchversion,
                                                     string appPath,
                                                     string serviceName,
                                                     List<PostAction> copyList)
        {
            string file = Path.Combine(VersionInfoPath, _appTitle + ".xml");
            if (!FileUtil.FolderExists(VersionInfoPath))
            {
                Directory.CreateDirectory(VersionInfoPath);
            }
            try
            {
                #region "Create a new File"
                Log.logEvent(appTitle + ".xml file creating...");
                using (XmlTextWriter d_xtw = new XmlTextWriter(file, null))
                {
                    d_xtw.Formatting = Formatting.Indented;
                    d_xtw.Indentation = 6;
                    d_xtw.Namespaces = false;
                    d_xtw.WriteStartDocument();
                    d_xtw.WriteStartElement("", "VersionInfo", "");
                    d_xtw.WriteStartElement("", "Packages", "");
                    d_xtw.WriteStartElement("", "Package", "");
                    d_xtw.WriteAttributeString("Name", appTitle);
                    d_xtw.WriteAttributeString("Version", patchversion);
                    d_xtw.WriteAttributeString("Path", appPath);
                    d_xtw.WriteStartElement("", "Program", "");
                    d_xtw.WriteAttributeString("Name", appTitle);
                    d_xtw.WriteAttributeString("ServiceName", serviceName);
                    d_xtw.WriteStartElement("", "PostAction", "");
                    d_xtw.WriteStartElement("", "CopyList", "");
                    d_xtw.WriteEndElement();//CopyList
                    d_xtw.WriteEndElement();//PostAction
                    d_xtw.WriteEndElement();//Program
                    d_xtw.WriteEndElement();//Package
                    d_xtw.WriteEndElement();//Packages
                    d_xtw.Flush();

                }
                // With a null or empty list, the file keeps its empty CopyList and is not
                // rewritten.
                if (copyList != null && copyList.Count > 0)
                {
                    XmlDocument doc = new XmlDocument();
                    doc.XmlResolver = null;
                    doc.Load(file);
                    XmlNodeList nodeList = doc.SelectNodes("//CopyList");

                    foreach (XmlNode listNode in nodeList)
                    {
                        // Items are named Item1, Item2 and so on in list order, restarting at 1
                        // for each CopyList node; the written file holds one such node.
                        int counter = 1;
                        foreach (PostAction pst in copyList)
                        {

                            XmlElement childEle = doc.CreateElement("Item" + counter);
                            XmlAttribute attr1 = doc.CreateAttribute("FromDir");
                            attr1.Value = pst.FromDir;
                            childEle.Attributes.Append(attr1);

                            XmlAttribute attr2 = doc.CreateAttribute("ToDir");
                            attr2.Value = pst.ToDir;
                            childEle.Attributes.Append(attr2);

                            listNode.AppendChild(childEle);
                            counter++;

                            // The whole document is rewritten after each appended item, so after
                            // the last item the file holds all of them; for three items the file
                            // is written three times, and the rewritten file is UTF-16 encoded.
                            using (XmlTextWriter xw = new XmlTextWriter(file, Encoding.Unicode))
                            {

                                doc.WriteTo(xw);
                            }

                        }
                    }
                }
                Log.logEvent(appTitle + ".xml file created");
                #endregion
            }
            catch (Exception ex)
            {
                // Errors after the directory check are logged here and not passed on, so
                // registerApplication cannot tell a failed write from a successful one.
                Log.logEvent("Error Occured while creating New " + appTitle + ".xml: " + ex.Message);
            }
        }

    }


}
