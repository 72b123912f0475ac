/*
 * Copies the selected version's settings folder into the user files folder, merging into whatever
 * is already there. The constructor stores the folder info, the version and the localized texts,
 * and KopiereAlleUserDateien reads all three through the properties, so they must be set before it
 * runs. Failures are reported in message boxes.
 */
using System;
using System.Windows.Forms;
using System.IO;
using Starter.Common;
using Starter.Localization;
using Common.PCDInfo;

namespace Starter.DataAccessCopyPCDFiles
{
    public class clsKopierePCDUserFiles
    {
        private ClsPCDInfo _PCDInfo;

        private PCDVersion _SelectedPCDVersion;

        private Localize _Localize;

        public clsKopierePCDUserFiles(ClsPCDInfo _PCDInfo, PCDVersion _SelectedPCDVersion, Localize _Localize)
        {
            // Used only as the title of the warning shown if storing the values throws.
            string Caption = string.Format("{0} - {1}", "clsKopierePCDUserFiles", "Sub New()");

             try
            {
                this.PCDInfo = _PCDInfo;

                this.SelectedPCDVersion = _SelectedPCDVersion;

                this.Localize = _Localize;

            }
            catch (Exception ex) { MessageBox.Show(ex.Message, Caption, MessageBoxButtons.OK, MessageBoxIcon.Warning); }
        }

        public ClsPCDInfo PCDInfo
        {
            get
            { return _PCDInfo; }
            set
            {
                _PCDInfo = value;
            }
        }

        public PCDVersion SelectedPCDVersion
        {
            get
            { return _SelectedPCDVersion; }
            set
            {
                _SelectedPCDVersion = value;
            }
        }

        public Localize Localize
        {
            get { return _Localize; }
            set
            { _Localize = value; }
        }




        /// <summary>
        /// Returns false only when the copy throws; a skipped copy still counts as success.
        /// </summary>
        public bool KopiereAlleUserDateien()
        {
            string Caption = string.Format("{0} - {1}", "clsKopierePCDUserFiles", "KopiereAlleUserDateien");

            bool boRet = false;

            // These texts are read before the try, so an exception here reaches the caller and not
            // the message box.
            string strMessage = Localize.Message.MessageErrorCopyUserFiles;
            string strCaption = string.Format("{0} - {1}", SelectedPCDVersion.VersionsName,Localize.Message.CaptionCopyUserFiles);

            string CopyFrom = Localize.Message.UserFilesCopyFrom;
            string CopyTo = Localize.Message.UserFilesCopyTo;

            try
            {
                // With no settings folder set, nothing is created or copied and the result is
                // true.
                if (!string.IsNullOrEmpty(SelectedPCDVersion.SettingsDir))
                {
                    // Creates missing parent folders too, and does nothing if the folder already
                    // exists.
                    Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(PCDInfo.PcdUserFilesFolder);

                    // Both checks are evaluated; if the source folder is missing, the copy is
                    // skipped without a message.
                    if (Directory.Exists(SelectedPCDVersion.SettingsDir) & Directory.Exists(PCDInfo.PcdUserFilesFolder))
                    {
                        // Copies subfolders as well, and true overwrites files of the same name in
                        // the target.
                        Microsoft.VisualBasic.FileIO.FileSystem.CopyDirectory(SelectedPCDVersion.SettingsDir, PCDInfo.PcdUserFilesFolder, true);
                    }
                }


                boRet = true;
            }
            catch (Exception ex)
            {
                // The message shows both folders so the failing path can be seen; the exception
                // message fills the text's {0}, and the method returns false.
                MessageBox.Show(string.Format(strMessage, ex.Message) + "\r\n\r\n" + CopyFrom + " '" + SelectedPCDVersion.SettingsDir + "'" + "\r\n" + CopyTo + " '" + PCDInfo.PcdUserFilesFolder + "'" + "\r\n\r\n", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            return boRet;
        }
    }
}
