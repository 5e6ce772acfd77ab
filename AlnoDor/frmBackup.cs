using System;
using System.IO;
using System.Windows.Forms;

namespace AlnoDor
{
    /// <summary>
    /// The backup dialog: once shown it runs cBackupProcesser for the data folder it was given,
    /// shows the processer's messages and progress, and closes itself when it reports Finished.
    /// The backup root, the data file and the documents folder come from the user settings.
    /// </summary>
    public class frmBackup : Form
    {
        protected string m_AppDataPath;                                             // Settings/Appdata Path
        protected string m_UserSettings;                                            // User base Settings (XML)
        protected string m_AppName;                                                 // Application Name
        protected string m_MappingFile;                                             // Mapping File
        protected bool m_Success;                                                   // Backup Finished OK
        protected string m_BackupLoc;                                               // The Backup Folder made

        private Label lblMsg;
        private ProgressBar pbBackup;

        public frmBackup()
        {
            InitializeComponent();
        }

        public string AppDataPath { get { return m_AppDataPath; } set { m_AppDataPath = value; } }
        public string UserSettings { get { return m_UserSettings; } set { m_UserSettings = value; } }
        public string AppName { get { return m_AppName; } set { m_AppName = value; } }
        public string MappingFile { get { return m_MappingFile; } set { m_MappingFile = value; } }
        public bool Success { get { return m_Success; } }
        public string BackupLoc { get { return m_BackupLoc; } }

        private void InitializeComponent()
        {
            this.lblMsg = new Label();
            this.pbBackup = new ProgressBar();
            this.SuspendLayout();
            this.lblMsg.AutoEllipsis = true;
            this.lblMsg.Location = new System.Drawing.Point(12, 12);
            this.lblMsg.Size = new System.Drawing.Size(420, 34);
            this.pbBackup.Location = new System.Drawing.Point(12, 52);
            this.pbBackup.Size = new System.Drawing.Size(420, 20);
            this.ClientSize = new System.Drawing.Size(444, 86);
            this.Controls.Add(this.lblMsg);
            this.Controls.Add(this.pbBackup);
            this.ControlBox = false;
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "   Create Backup";
            this.ResumeLayout(false);
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            this.Refresh();

            cBackupProcesser P = new cBackupProcesser();
            P.AppDataPath = m_AppDataPath;
            P.UserSettings = m_UserSettings;
            P.AppName = m_AppName;
            P.MappingFile = m_MappingFile;
            P.BackupLocation = Settings.GetBackupLocation(m_UserSettings);
            P.PayrollsFile = Settings.GetDataFile(m_UserSettings, m_AppDataPath, m_AppName);
            // The processer swaps the documents root in the paths it lists, which come back in
            // full form, so the root is given in that form too.
            P.UserDocsLocation = Path.GetFullPath(Settings.GetDocsFolder(m_UserSettings, m_AppDataPath));

            P.InitPB += (Min, Max, V) => { pbBackup.Minimum = Min; pbBackup.Maximum = Max; pbBackup.Value = V; };
            P.IncrementPB += () => { pbBackup.Increment(1); Application.DoEvents(); };
            P.MessageRaised += (Msg) => { lblMsg.Text = Msg; lblMsg.Refresh(); };
            P.Finished += (Success, Pth) => { m_Success = Success; m_BackupLoc = Pth; };

            P.Process();
            this.Close();
        }
    }
}
