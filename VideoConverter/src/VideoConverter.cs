/*
 * Lets the user pick video files and converts each one, in turn, to an .mp4 in the same folder by
 * running ffmpeg/ffmpeg.exe on a worker thread. The button handler checks that the executable
 * exists and what kind of drive the files are on, stores the selection in mFiles, and starts
 * startConvert. For each file, startConvert launches one ffmpeg process and waits for it to exit.
 * Status messages and every ffmpeg output line collect in a StringBuilder guarded by mylock, which
 * is copied into the read-only text box on the UI thread. Closing the form sets mClosing and tries
 * to kill the current process, which stops the loop.
 */
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace VideoConverter.WinForms
{
    public partial class VideoConverter : Form
    {
        /// <summary>
        /// Once the user picks Retry for a non-fixed drive, later selections skip the drive check
        /// for as long as the form lives.
        /// </summary>
        private bool mIgnoreDriveTypeMessage = false;

        private delegate void InfoDelegate(string message);
        private delegate void UpdateCurrentFileDelegate(string message);

        /// <summary>
        /// Shared with FormClosing on the UI thread so that it can kill the running ffmpeg process.
        /// </summary>
        private System.Diagnostics.Process build;
        private string[] mFiles = null;
        /// <summary>
        /// Set by FormClosing. The worker checks it before each file and after each process exits,
        /// so it stops posting updates to a form that is closing.
        /// </summary>
        private bool mClosing = false;

        

        /// <summary>
        /// Holds the whole log. The text box is rebuilt from it on each update.
        /// </summary>
        private System.Text.StringBuilder outputWindow = new System.Text.StringBuilder("");
        /// <summary>
        /// Guards outputWindow, which ffmpeg's reader threads append to while the UI thread reads
        /// it.
        /// </summary>
        private object mylock = new object();
        OpenFileDialog mOFD = new OpenFileDialog();

        public VideoConverter()
        {
            InitializeComponent();
            mOFD.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures).ToString();
            mOFD.Multiselect = true;
            mOFD.RestoreDirectory = true;
            mOFD.Title = "Select video file(s)";

            // The relative path resolves against the process's current directory. If the file is
            // missing, an error is logged, the form still opens, and SelectFilesSelected later
            // returns without doing anything.
            if (File.Exists("ffmpeg/ffmpeg.exe") == false)
            {
                Info("Error: Could not find ffppeg/ffmpeg.exe?\r\n");
            }
        }

        private void mSelectFilesButton_Click(object sender, EventArgs e)
        {
            SelectFilesSelected();
        }

        /// <summary>
        /// Returns false only when the user cancels the warning. Any exception from reading the
        /// path root or the drive is swallowed, and the path is treated as usable.
        /// </summary>
        public bool IsDriveOkToUse(string path)
        {
            if (mIgnoreDriveTypeMessage == true)
                return true;

            try
            {
                string driveLetter = Path.GetPathRoot(path);
                DriveInfo driveInfo = new DriveInfo(driveLetter);
                if (driveInfo.DriveType != DriveType.Fixed)
                {
                    DialogResult result = MessageBox.Show("The location of this media is from a non fixed drive (e.g. a CD drive or USB stick).  For this to work properly all media files must be imported from the computer hard-drive.\n\r\n\rIt is strongly recommended to copy your media files onto the computer first.\n\r\n\rSelect 'Cancel' to abort or 'Retry' to import the media anyway.", "Non fixed drive", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning);

                    if (result != DialogResult.Retry)
                    {
                        return false;
                    }
                    mIgnoreDriveTypeMessage = true;
                }
            }
            catch
            {
            }
            return true;
        }

        private void SelectFilesSelected()
        {
            // Cleared first, so a cancelled dialog or a rejected drive leaves it null and no
            // thread starts.
            mFiles = null;
            if (File.Exists("ffmpeg/ffmpeg.exe") == false)
            {
                return;
            }
            if (mOFD.ShowDialog().Equals(DialogResult.OK) && mOFD.FileNames.Length > 0)
            {
                // Only the first selected file's drive is checked.
                if (IsDriveOkToUse(mOFD.FileNames[0]) == false)
                    return;

                mOFD.InitialDirectory = Path.GetDirectoryName(mOFD.FileNames[0]);
                mFiles = mOFD.FileNames;
            }
            if (mFiles == null)
                return;
            // Stays disabled until Finished runs, so a second worker can't start while mFiles is
            // in use.
            mSelectFilesButton.Enabled = false;

            Thread t1 = new Thread(new ThreadStart(startConvert));
            t1.Start();
        }

        private void startConvert()
        {
            foreach (string file in mFiles)
            {
                if (mClosing)
                {
                    return;
                }
                string sourceFileName = Path.GetFileName(file);
                // For example, C:\Videos\clip.avi becomes C:\Videos\clipconverted.mp4, and the -y
                // argument lets ffmpeg overwrite an existing file with that name.
                string convertedFileName = Path.GetFileNameWithoutExtension(sourceFileName) + "converted.mp4";
                string convertedFilePath = Path.GetDirectoryName(file) + "\\" + convertedFileName;

                Info("Converting \"" + sourceFileName + "\" to \"" + convertedFileName + "\"\r\n");

                UpdateCurrentFile(sourceFileName);

                build = new System.Diagnostics.Process();
                build.StartInfo.Arguments = "-i \"" + file + "\" -y \"" + convertedFilePath + "\"";
                build.StartInfo.FileName = "ffmpeg/ffmpeg.exe";
                build.StartInfo.UseShellExecute = false;
                build.StartInfo.RedirectStandardOutput = true;
                build.StartInfo.RedirectStandardError = true;
                build.StartInfo.CreateNoWindow = true;
                // Both streams feed the same handler, so progress lines and error lines are
                // interleaved in the log.
                build.ErrorDataReceived += new System.Diagnostics.DataReceivedEventHandler(build_ErrorDataReceived);
                build.OutputDataReceived += new System.Diagnostics.DataReceivedEventHandler(build_ErrorDataReceived);
                build.EnableRaisingEvents = true;
                build.Start();
                build.BeginOutputReadLine();
                build.BeginErrorReadLine();
                // Blocks the worker until ffmpeg exits or FormClosing kills it.
                build.WaitForExit();
                build.Dispose();
                if (mClosing)
                    return;
                Info("\r\nConverted " + sourceFileName + " to " + convertedFileName + "\r\n");
            }
            build = null;
            if (mClosing)
                return;
            // Runs Finished on the UI thread, which re-enables the button.
            this.BeginInvoke(new MethodInvoker(Finished));
        }

        public void UpdateCurrentFile(string file)
        {
            // When called from the worker, it reposts itself to the UI thread and returns, so the
            // label updates asynchronously.
            if (this.InvokeRequired)
            {

                this.BeginInvoke(new UpdateCurrentFileDelegate(UpdateCurrentFile), file);
                return;
            }
            mCurrentFileLabel.Text = "Convertng: " + file;
        }

        public void Info(string message)
        {
            if (this.InvokeRequired)
            {

                this.BeginInvoke(new InfoDelegate(Info), message);
                return;
            }
            lock (mylock)
            {
                outputWindow.Append(message);
            }
            // Copies the full buffer, then moves the caret to the end so the box scrolls to the
            // newest text.
            UpdateOutputWindow();
        }

        private void Finished()
        {


            Info("\r\nAll Done\r\n");
            mSelectFilesButton.Enabled = true;
            mCurrentFileLabel.Text = "";
        }



        private void UpdateOutputWindow()
        {
             lock (mylock)
            {
                mOutputTextBox.Text = outputWindow.ToString();
            }
            mOutputTextBox.SelectionStart = mOutputTextBox.TextLength;
            mOutputTextBox.ScrollToCaret();
        }

        /// <summary>
        /// Runs on a reader thread. Null data marks the end of a stream, and empty lines are
        /// skipped. An InvalidOperationException from BeginInvoke, for example when the window
        /// handle is gone, is ignored.
        /// </summary>
        private void build_ErrorDataReceived(object sender, System.Diagnostics.DataReceivedEventArgs e)
        {
            if (!String.IsNullOrEmpty(e.Data))
            {
                lock (mylock)
                {
                    outputWindow.Append(Environment.NewLine + e.Data);
                }
                try
                {
                    this.BeginInvoke(new MethodInvoker(UpdateOutputWindow));
                }
                catch (InvalidOperationException)
                {
                }
            }
        }

        private void VideoConverter_FormClosing(object sender, FormClosingEventArgs e)
        {
            mClosing = true;
            // Copied to a local because the worker can replace or clear build at the same time.
            System.Diagnostics.Process running = build;
            if(running!=null)
            {
                try
                {
                    running.Kill();
                }
                catch (InvalidOperationException)
                {
                }
                catch (System.ComponentModel.Win32Exception)
                {
                }
            }
        }

    }
}
