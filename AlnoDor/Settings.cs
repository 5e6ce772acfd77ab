using System;
using System.Xml;

using Microsoft.VisualBasic;

namespace AlnoDor
{
    /// <summary>
    /// Reads the locations a backup needs from the user settings file (root VATPRO), as the
    /// program's own Properties do.
    /// </summary>
    public static class Settings
    {
        /// <summary>
        /// Load throws when the file is missing. An empty stored location gives the fixed default.
        /// </summary>
        public static string GetBackupLocation(string US)
        {
            string D = GetText(US, "VATPRO/Locations/Backup");
            if (D != "") return D;
            return "C:\\VAT Backup\\";
        }

        /// <summary>
        /// The alternative data file when Locations/Senders is typed A, ALT or ALTERNATIVE and holds a
        /// path; otherwise "&lt;AppName&gt;.mdb" in the standard Settings\Database folder.
        /// </summary>
        public static string GetDataFile(string US, string AppDataPath, string AppName)
        {
            XmlDocument xDoc = new XmlDocument();
            xDoc.Load(US);
            XmlNode nd = xDoc.SelectSingleNode("VATPRO/Locations/Senders");
            if (nd != null && nd.InnerText != "")
            {
                XmlNode nda = nd.SelectSingleNode("@Type");
                switch (nda == null ? "" : Strings.UCase(nda.Value))
                {
                    case "A":
                    case "ALT":
                    case "ALTERNATIVE":
                        return nd.InnerText;
                }
            }
            return AppDataPath + "\\Settings\\Database\\" + AppName + ".mdb";
        }

        /// <summary>
        /// The documents folder (Folders/DOCS), or "UserDocs" in the data folder when none is set.
        /// </summary>
        public static string GetDocsFolder(string US, string AppDataPath)
        {
            string D = GetText(US, "VATPRO/Folders/DOCS");
            if (D != "") return D;
            return AppDataPath + "\\UserDocs";
        }

        private static string GetText(string US, string N)
        {
            XmlDocument xDoc = new XmlDocument();
            xDoc.Load(US);
            string sRes = "";
            XmlNodeList Nl = xDoc.SelectNodes(N);
            for (int i = 0; i < Nl.Count; i++)
            {
                sRes += (i > 0 ? "\r\n\r\n" : "") + Nl[i].InnerText;
            }
            return sRes.Trim();
        }
    }
}
