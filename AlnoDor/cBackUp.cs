/*
 * Holds the paths a backup needs and passes them to frmBackup, which runs the backup in a modal
 * dialog. After a successful run, the folder the dialog reports is kept in Location. NextLocation
 * predicts the dated folder name a new backup would get under the configured backup root. It uses
 * BackUpLoc to read that root from the user settings and AppStr to join the application name and
 * the date.
 */
using System;
using System.Windows.Forms;

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace AlnoDor
{
    public class cBackUp
    {
        protected string m_AppDataPath;                                             // Settings/Appdata Path
        protected string m_UserSettings;                                            // User base Settings (XML)
        protected string m_AppName;                                                 // Application Name
        /// <summary>
        /// Set only by BackUpProcess after a successful dialog; a failed run leaves the previous
        /// value in place.
        /// </summary>
        protected string m_Location;                                                // Thr Resulting Location 
        protected string m_MappingFile;                                             // Mapping File

        public cBackUp ()
        {
        }

        public string AppDataPath { get { return m_AppDataPath; } set { m_AppDataPath = value; } }
        public string UserSettings { get { return m_UserSettings; } set { m_UserSettings = value; } }
        public string AppName { get { return m_AppName; } set { m_AppName = value; } }
        public string MappingFile { get { return m_MappingFile; } set { m_MappingFile = value; } }
        public string Location { get { return m_Location; } }

        public string NextLocation
        {
            get
            {
                string result;
                string BLoc = this.BackUpLoc;
                // The name is AppName, a space, then today's date as yyyy-MM-dd; with an empty
                // AppName the name is just the date.
                string FolderName = this.AppStr(this.m_AppName, Strings.Format(DateAndTime.Now, "yyyy-MM-dd"), " ");
                result = BLoc + "\\" + FolderName;
                if (My.MyProject.Computer.FileSystem.DirectoryExists(result))
                {
                    int jj = 0;
                    // Runs only when today's folder already exists. Each sibling whose name starts
                    // with that name plus a space is parsed, and the highest suffix plus one is
                    // appended: with 01 and 03 present the result ends in 04, and with none
                    // present it ends in 01.
                    foreach (string ff in My.MyProject.Computer.FileSystem.GetDirectories(BLoc, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, new string[]{
                FolderName + " *"
            }))
                    {
                        // Mid is 1-based, so Len(result)+2 skips the full path and the separating
                        // space; Val reads the leading digits and gives 0 for text that does not
                        // start with a number.
                        int j = checked((int)System.Math.Round(Conversion.Val(Strings.Mid(ff, Strings.Len(result) + 2))));
                        if (j > jj)
                        {
                            jj = j;
                        }
                    }
                    result = result + " " + Strings.Format(jj + 1, "00");
                }
                return result;
            }
        }
        protected string AppStr(string S1, string S2, string Sep)
        {
            // The separator is added only when both parts are non-empty: ("Pay", "x", " ") gives
            // "Pay x", while ("", "x", " ") gives "x".
            return Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(S1, Interaction.IIf((Operators.CompareString(S1, "", false) != 0 & Operators.CompareString(S2, "", false) != 0), Sep, "")), S2));
        }
        protected string BackUpLoc
        {
            get
            {
                // One trailing backslash is removed so callers can append a backslash and a folder
                // name without doubling it; an empty value stays empty.
                string result = Settings.GetBackupLocation (m_UserSettings);
                if (Operators.CompareString(Strings.Right(result, 1), "\\", false) == 0)
                {
                    result = Strings.Mid(result, 1, checked(Strings.Len(result) - 1));
                }
                return result;
            }
        }
        public bool BackUpProcess ()
        {
            frmBackup frm = new frmBackup();

            // The paths must be set on the form before ShowDialog, which blocks until the dialog
            // closes.
            frm.AppDataPath = this.m_AppDataPath;
            frm.UserSettings = this.m_UserSettings;
            frm.AppName = this.m_AppName;
            frm.MappingFile = this.m_MappingFile;

            frm.ShowDialog();
            if (frm.Success)
                this.m_Location = frm.BackupLoc;

            return frm.Success; 
        }
        public bool RestoredProcess ()
        {
            Interaction.MsgBox("Not Implemented");
            return true;
        }
    }
}
