/*
 * Copies an application's data into a new dated backup folder and reports progress through events
 * instead of touching any UI itself. Process runs the whole job in a fixed order. It creates the
 * root and a uniquely numbered dated folder, then copies three single files into it. Finally it
 * mirrors the user documents tree into a Documents subfolder, creating every folder first and then
 * copying every file. MessageRaised carries status text, InitPB and IncrementPB drive a progress
 * bar, and Finished reports success with the new folder or failure with an empty path. The
 * properties must be set before Process is called.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

using Microsoft.VisualBasic;

namespace AlnoDor
{
    public class cBackupProcesser
    {
        protected string m_AppDataPath;                                             // Settings/Appdata Path
        protected string m_UserSettings;                                            // User base Settings (XML)
        protected string m_MappingFile;                                             // Mapping File
        protected string m_PayrollsFile;                                            // Payrolls File
        protected string m_UserDocsLocation;                                        // User Documents Folder
        /// <summary>
        /// May end with a backslash; BackUpLoc strips one before any path is built from it.
        /// </summary>
        protected string m_BackupLocation;                                          // Where the BackUps are to be stored
        protected string m_AppName;                                                 // ApplicationName.

        /// <summary>
        /// Raised once per Process run: true with the created backup folder, or false with an empty
        /// string after an exception.
        /// </summary>
        public delegate void FinishedEventHandler (bool Success, string Pth);
        private FinishedEventHandler FinishedEvent;
        public event FinishedEventHandler Finished
        {
            // Each accessor builds the new delegate list and swaps it in with CompareExchange only
            // if no other thread changed the field meanwhile, retrying until the swap succeeds, so
            // concurrent subscriptions are not lost. The other three events use the same pattern.
            add
            {
                FinishedEventHandler finishedEventHandler = FinishedEvent;
                FinishedEventHandler finishedEventHandler2;
                do
                {
                    finishedEventHandler2 = finishedEventHandler;
                    FinishedEventHandler value2 = (FinishedEventHandler)Delegate.Combine(finishedEventHandler2, value);
                    finishedEventHandler = Interlocked.CompareExchange<FinishedEventHandler>(ref FinishedEvent, value2, finishedEventHandler2);
                }
                while (finishedEventHandler != finishedEventHandler2);
            }
            remove
            {
                FinishedEventHandler finishedEventHandler = FinishedEvent;
                FinishedEventHandler finishedEventHandler2;
                do
                {
                    finishedEventHandler2 = finishedEventHandler;
                    FinishedEventHandler value2 = (FinishedEventHandler)Delegate.Remove(finishedEventHandler2, value);
                    finishedEventHandler = Interlocked.CompareExchange<FinishedEventHandler>(ref FinishedEvent, value2, finishedEventHandler2);
                }
                while (finishedEventHandler != finishedEventHandler2);
            }
        }

        /// <summary>
        /// Raised once at the start of Process with the range the later IncrementPB calls step
        /// through.
        /// </summary>
        public delegate void InitPBEventHandler(int Min, int Max, int V);
        private InitPBEventHandler InitPBEvent;
        public event InitPBEventHandler InitPB
        {
            add
            {
                InitPBEventHandler initPBEventHandler = InitPBEvent;
                InitPBEventHandler initPBEventHandler2;
                do
                {
                    initPBEventHandler2 = initPBEventHandler;
                    InitPBEventHandler value2 = (InitPBEventHandler)Delegate.Combine(initPBEventHandler2, value);
                    initPBEventHandler = Interlocked.CompareExchange<InitPBEventHandler>(ref InitPBEvent, value2, initPBEventHandler2);
                }
                while (initPBEventHandler != initPBEventHandler2);
            }
            remove
            {
                InitPBEventHandler initPBEventHandler = InitPBEvent;
                InitPBEventHandler initPBEventHandler2;
                do
                {
                    initPBEventHandler2 = initPBEventHandler;
                    InitPBEventHandler value2 = (InitPBEventHandler)Delegate.Remove(initPBEventHandler2, value);
                    initPBEventHandler = Interlocked.CompareExchange<InitPBEventHandler>(ref InitPBEvent, value2, initPBEventHandler2);
                }
                while (initPBEventHandler != initPBEventHandler2);
            }
        }

        public delegate void MessageRaisedEventHandler(string Msg);
        private MessageRaisedEventHandler MessageRaisedEvent;
        public event MessageRaisedEventHandler MessageRaised
        {
            add
            {
                MessageRaisedEventHandler messageRaisedEventHandler = this.MessageRaisedEvent;
                MessageRaisedEventHandler messageRaisedEventHandler2;
                do
                {
                    messageRaisedEventHandler2 = messageRaisedEventHandler;
                    MessageRaisedEventHandler value2 = (MessageRaisedEventHandler)Delegate.Combine(messageRaisedEventHandler2, value);
                    messageRaisedEventHandler = Interlocked.CompareExchange<MessageRaisedEventHandler>(ref this.MessageRaisedEvent, value2, messageRaisedEventHandler2);
                }
                while (messageRaisedEventHandler != messageRaisedEventHandler2);
            }
            remove
            {
                MessageRaisedEventHandler messageRaisedEventHandler = MessageRaisedEvent;
                MessageRaisedEventHandler messageRaisedEventHandler2;
                do
                {
                    messageRaisedEventHandler2 = messageRaisedEventHandler;
                    MessageRaisedEventHandler value2 = (MessageRaisedEventHandler)Delegate.Remove(messageRaisedEventHandler2, value);
                    messageRaisedEventHandler = Interlocked.CompareExchange<MessageRaisedEventHandler>(ref MessageRaisedEvent, value2, messageRaisedEventHandler2);
                }
                while (messageRaisedEventHandler != messageRaisedEventHandler2);
            }
        }

        /// <summary>
        /// Raised after each fixed step of Process, after every folder created and after every file
        /// copied.
        /// </summary>
        public delegate void IncrementPBEventHandler();
        private IncrementPBEventHandler IncrementPBEvent;
        public event IncrementPBEventHandler IncrementPB
        {
            add
            {
                IncrementPBEventHandler incrementPBEventHandler = IncrementPBEvent;
                IncrementPBEventHandler incrementPBEventHandler2;
                do
                {
                    incrementPBEventHandler2 = incrementPBEventHandler;
                    IncrementPBEventHandler value2 = (IncrementPBEventHandler)Delegate.Combine(incrementPBEventHandler2, value);
                    incrementPBEventHandler = Interlocked.CompareExchange<IncrementPBEventHandler>(ref IncrementPBEvent, value2, incrementPBEventHandler2);
                }
                while (incrementPBEventHandler != incrementPBEventHandler2);
            }
            remove
            {
                IncrementPBEventHandler incrementPBEventHandler = IncrementPBEvent;
                IncrementPBEventHandler incrementPBEventHandler2;
                do
                {
                    incrementPBEventHandler2 = incrementPBEventHandler;
                    IncrementPBEventHandler value2 = (IncrementPBEventHandler)Delegate.Remove(incrementPBEventHandler2, value);
                    incrementPBEventHandler = Interlocked.CompareExchange<IncrementPBEventHandler>(ref IncrementPBEvent, value2, incrementPBEventHandler2);
                }
                while (incrementPBEventHandler != incrementPBEventHandler2);
            }
        }

        public cBackupProcesser()
        {
        }
        public string AppDataPath { get { return m_AppDataPath; } set { m_AppDataPath = value; } }
        public string UserSettings { get { return m_UserSettings; } set { m_UserSettings = value; } }
        public string UserDocsLocation { get { return m_UserDocsLocation; } set { m_UserDocsLocation = value; } }
        public string PayrollsFile { get { return m_PayrollsFile; } set { m_PayrollsFile = value; } }
        public string BackupLocation { get { return m_BackupLocation; } set { m_BackupLocation = value; } }
        public string MappingFile { get { return m_MappingFile; } set { m_MappingFile = value; } }
        public string AppName { get { return m_AppName; } set { m_AppName = value; } }

        /// <summary>
        /// Every failure inside, such as a missing UserDocsLocation or a locked file, is caught
        /// here. The user sees a message box, and Finished is raised with false. Files already
        /// copied stay in the backup folder.
        /// </summary>
        public void Process()
        {
            try
            {
                // Each event field is copied to a local before the null check, so a handler
                // removed on another thread between the check and the call cannot cause a null
                // call.
                MessageRaisedEventHandler messageRaisedEvent = this.MessageRaisedEvent;
                if (messageRaisedEvent != null)
                {
                    messageRaisedEvent("Initialising Backup");
                }
                var BLoc = this.BackUpLoc;
                // Both lists are collected up front with full paths from all nesting levels, so
                // the progress range is known before any copying begins.
                var Fldrs = My.MyProject.Computer.FileSystem.GetDirectories(this.m_UserDocsLocation, Microsoft.VisualBasic.FileIO.SearchOption.SearchAllSubDirectories, new String[] { "*" });
                var Files = My.MyProject.Computer.FileSystem.GetFiles(this.m_UserDocsLocation, Microsoft.VisualBasic.FileIO.SearchOption.SearchAllSubDirectories, new String[] { "*" });
                InitPBEventHandler initPBEvent = this.InitPBEvent;
                if (initPBEvent != null)
                {
                    // For example, 3 folders and 10 files give a range of 0 to 19.
                    initPBEvent(0, checked(Fldrs.Count + Files.Count + 6), 0);
                }
                MessageRaisedEventHandler messageRaisedEvent2 = this.MessageRaisedEvent;
                if (messageRaisedEvent2 != null)
                {
                    messageRaisedEvent2("Creating Backup Folder");
                }
                // Dir returns an empty string when nothing matches, and only then is the backup
                // root created.
                if (Operators.CompareString(FileSystem.Dir(BLoc, FileAttribute.Directory), "", false) == 0)
                {
                    My.MyProject.Computer.FileSystem.CreateDirectory(BLoc);
                    Thread.Sleep(10);
                }
                // BLoc now points at the new dated folder, and everything below is written inside
                // it.
                BLoc = this.CreateNewBackupLocation(BLoc);
                Thread.Sleep(10);

                IncrementPBEventHandler incrementPBEvent = this.IncrementPBEvent;
                if (incrementPBEvent != null)
                {
                    incrementPBEvent();
                }
                var DocsLoc = BLoc + "\\Documents";

                // Documents holds the mirrored copy of the user documents tree.
                CreateNewLocation (DocsLoc);
                Thread.Sleep(10);
                incrementPBEvent = this.IncrementPBEvent;
                if (incrementPBEvent != null)
                {
                    incrementPBEvent();
                }
                messageRaisedEvent2 = this.MessageRaisedEvent;
                if (messageRaisedEvent2 != null)
                {
                    messageRaisedEvent2("Backing Up [" + this.m_PayrollsFile + "]");
                }
                // Copied into the top of the dated folder; a path that does not exist is skipped
                // silently by BackUpPayrollsFile.
                BackUpPayrollsFile (this.m_PayrollsFile, BLoc);
                Thread.Sleep(10);
                incrementPBEvent = this.IncrementPBEvent;
                if (incrementPBEvent != null)
                {
                    incrementPBEvent();
                }
                messageRaisedEvent2 = this.MessageRaisedEvent;
                if (messageRaisedEvent2 != null)
                {
                    messageRaisedEvent2("Backing Up [" + this.m_UserSettings + "]");
                }
                // The user settings and mapping files go through the same single-file copy as the
                // payrolls file.
                BackUpPayrollsFile(m_UserSettings, BLoc);
                Thread.Sleep(10);
                incrementPBEvent = this.IncrementPBEvent;
                if (incrementPBEvent != null)
                {
                    incrementPBEvent();
                }
                messageRaisedEvent2 = this.MessageRaisedEvent;
                if (messageRaisedEvent2 != null)
                {
                    messageRaisedEvent2("Backing Up [" + this.m_MappingFile + "]");
                }
                BackUpPayrollsFile(this.m_MappingFile, BLoc);
                Thread.Sleep(10);
                incrementPBEvent = this.IncrementPBEvent;
                if (incrementPBEvent != null)
                {
                    incrementPBEvent();
                }
                // Folders are created before files are copied, so empty folders are reproduced
                // too.
                CreateFolderStruture(Fldrs, this.m_UserDocsLocation, DocsLoc);
                incrementPBEvent = this.IncrementPBEvent;
                if (incrementPBEvent != null)
                {
                    incrementPBEvent();
                }
                CopyFiles(Files, this.m_UserDocsLocation, DocsLoc);
                incrementPBEvent = this.IncrementPBEvent;
                if (incrementPBEvent != null)
                {
                    incrementPBEvent();
                }
                FinishedEventHandler finishedEvent = FinishedEvent;
                if (finishedEvent != null)
                {
                    // The path passed is the dated folder actually created, including any numeric
                    // suffix.
                    finishedEvent(true, BLoc);
                }
            }
            catch (Exception ex)
            {
                // SetProjectError and ClearProjectError keep the Visual Basic Err object in step
                // with the caught exception.
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Creating Backup");
                FinishedEventHandler finishedEvent2 = FinishedEvent;
                if (finishedEvent2 != null)
                {
                    // An empty path marks failure, so subscribers must not use it as a location.
                    finishedEvent2(false, "");
                }
                ProjectData.ClearProjectError();
            }
        }
        /// <summary>
        /// Keeps only the file name and copies it directly under BL, overwriting a file of the same
        /// name.
        /// </summary>
        private void BackUpPayrollsFile(string PRF, string BL)
        {
            if (My.MyProject.Computer.FileSystem.FileExists(PRF))
            {
                string FName = My.MyProject.Computer.FileSystem.GetFileInfo(PRF).Name;
                string PR = BL + "\\" + FName;
                My.MyProject.Computer.FileSystem.CopyFile(PRF, PR, true);
            }
        }
        protected string CreateNewBackupLocation(string BLoc)
        {
            // Same naming rule as NextLocation in cBackUp. AppName, a space and today's date form
            // the name, and a numeric suffix is added only when that folder already exists.
            string FolderName = this.AppStr(this.m_AppName, Strings.Format(DateAndTime.Now, "yyyy-MM-dd"), " ");
            string NewLoc = BLoc + "\\" + FolderName;
            if (My.MyProject.Computer.FileSystem.DirectoryExists(NewLoc))
            {
                int jj = 0;
                foreach (string ff in My.MyProject.Computer.FileSystem.GetDirectories(BLoc, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, new string[] { FolderName + " *" }))
                {
                    // Mid skips the full NewLoc path and the space after it, so with existing
                    // suffixes 01 and 02 the next folder gets 03; names whose suffix is not a
                    // number count as 0.
                    int j = checked((int)Math.Round(Conversion.Val(Strings.Mid(ff, Strings.Len(NewLoc) + 2))));
                    if (j > jj)
                    {
                        jj = j;
                    }
                }
                NewLoc = NewLoc + " " + Strings.Format(jj + 1, "00");
            }
            MessageRaisedEventHandler messageRaisedEvent = this.MessageRaisedEvent;
            if (messageRaisedEvent != null)
            {
                messageRaisedEvent("Creating Backup Folder [" + NewLoc + "]");
            }
            // The folder is created here, so the returned path exists when Process continues.
            My.MyProject.Computer.FileSystem.CreateDirectory(NewLoc);
            return NewLoc;
        }
        /// <summary>
        /// Create the New Backup Location, as needed
        /// </summary>
        protected void CreateNewLocation (string Loc)
        {
            // In a .NET regex @"\\$" is a literal backslash at the end, so one trailing separator
            // is removed before the existence check.
            string Folder = Regex.Replace (Loc, @"\\$", "");
            // Creation is skipped when the folder already exists, but the status message below is
            // raised in both cases.
            if (!My.MyProject.Computer.FileSystem.DirectoryExists(Folder))
            {
                My.MyProject.Computer.FileSystem.CreateDirectory(Folder);
            }
            MessageRaisedEventHandler messageRaisedEvent = this.MessageRaisedEvent;
            if (messageRaisedEvent != null)
            {
                messageRaisedEvent("Creating Backup Folder ["+Folder+"]");
            }
        }

        /// <summary>
        /// Joins S1 and S2 with Sep only when both are non-empty; with an empty AppName the folder
        /// name is just the date.
        /// </summary>
        protected string AppStr(string S1, string S2, string Sep)
        {
            return Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(S1, Interaction.IIf((Operators.CompareString(S1, "", false) != 0 & Operators.CompareString(S2, "", false) != 0), Sep, "")), S2));
        }

        protected void CreateFolderStruture(ReadOnlyCollection<string> Fldrs, string UD, string BLoc)
        {
            // Both roots drop one trailing backslash so they match the form of the enumerated
            // paths. For example, "C:\Docs\" becomes "C:\Docs", and a folder "C:\Docs\Tax" then
            // maps to BLoc plus "\Tax".
            string UDRoot = Strings.Mid(UD, 1, Conversions.ToInteger(Operators.SubtractObject(Strings.Len(UD), Interaction.IIf(Operators.CompareString(Strings.Right(UD, 1), "\\", false) == 0, 1, 0))));
            string BLocRoot = Strings.Mid(BLoc, 1, Conversions.ToInteger(Operators.SubtractObject(Strings.Len(BLoc), Interaction.IIf(Operators.CompareString(Strings.Right(BLoc, 1), "\\", false) == 0, 1, 0))));
            var enumerator = Fldrs.GetEnumerator();
            while (enumerator.MoveNext())
            {
                // Replace starts at character 1 and uses count -1, so every occurrence of UDRoot
                // is swapped, with a case-sensitive binary comparison.
                string ff = Strings.Replace(enumerator.Current, UDRoot, BLocRoot, 1, -1, CompareMethod.Binary);
                MessageRaisedEventHandler messageRaisedEvent = this.MessageRaisedEvent;
                if (messageRaisedEvent != null)
                {
                    messageRaisedEvent("Creating Backup Folder [" + ff + "]");
                }
                Thread.Sleep(10);
                // Already existing folders are left as they are, and the progress bar still
                // advances for them.
                if (!My.MyProject.Computer.FileSystem.DirectoryExists(ff))
                {
                    My.MyProject.Computer.FileSystem.CreateDirectory(ff);
                }
                IncrementPBEventHandler incrementPBEvent = this.IncrementPBEvent;
                if (incrementPBEvent != null)
                {
                    incrementPBEvent();
                }
            }
        }
        protected void CopyFiles(ReadOnlyCollection<string> Files, string UD, string BLoc)
        {
            string UDRoot = Strings.Mid(UD, 1, Conversions.ToInteger(Operators.SubtractObject(Strings.Len(UD), Interaction.IIf(Operators.CompareString(Strings.Right(UD, 1), "\\", false) == 0, 1, 0))));
            string BLocRoot = Strings.Mid(BLoc, 1, Conversions.ToInteger(Operators.SubtractObject(Strings.Len(BLoc), Interaction.IIf(Operators.CompareString(Strings.Right(BLoc, 1), "\\", false) == 0, 1, 0))));
            var enumerator = Files.GetEnumerator();
            while (enumerator.MoveNext())
            {
                string sourceFileName = enumerator.Current;
                // Uses the same root swap as CreateFolderStruture, so each file lands in the
                // mirrored folder created there.
                string ff = Strings.Replace(sourceFileName, UDRoot, BLocRoot, 1, -1, CompareMethod.Binary);
                MessageRaisedEventHandler messageRaisedEvent = this.MessageRaisedEvent;
                if (messageRaisedEvent != null)
                {
                    messageRaisedEvent("Backing Up File [" + sourceFileName + "]");
                }
                Thread.Sleep(10);
                // The final argument is true, so a file already present at the target is
                // overwritten rather than raising an error.
                My.MyProject.Computer.FileSystem.CopyFile(sourceFileName, ff, true);
                IncrementPBEventHandler incrementPBEvent = this.IncrementPBEvent;
                if (incrementPBEvent != null)
                {
                    incrementPBEvent();
                }
            }
        }
        protected string BackUpLoc
        {
            get
            {
                string result = m_BackupLocation;
                // Strings.Right returns an empty string for an empty value, so an empty location
                // is returned unchanged.
                if (Operators.CompareString(Strings.Right(result, 1), "\\", false) == 0)
                {
                    result = Strings.Mid(result, 1, checked(Strings.Len(result) - 1));
                }
                return result;
            }
        }
    }
}
