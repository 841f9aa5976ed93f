using System;
using System.Collections.Generic;
using ICSharpCode.SharpZipLib.Zip;
using System.IO;
using System.ComponentModel;

namespace ComprUtils
{
    /// <summary>
    /// Start UnZip decompressing.
    /// </summary>
    public class UnZip : BackgroundWorker, IUnpack
    {
        /// <summary>
        /// FastZip raises its per-file events through this FastZipEvents instance, so both must
        /// stay paired.
        /// </summary>
        private FastZip _fz;
        private FastZipEvents _fze;

        private string _zipFilename;
        private int _totalFilesInZip;
        private string _targetDir;
        private int _iCount = 0;

        public UnZip()
            : base()
        {
            this._fze = new FastZipEvents();
            this._fz = new FastZip(this._fze);
        }

        /// <summary>
        /// The packed filename with full path.
        /// </summary>
        public string PackFilename
        {
            get { return _zipFilename; }
            set { _zipFilename = value; }
        }

        /// <summary>
        /// Directory where the files will be unpacked.
        /// </summary>
        public string TargetDir
        {
            get { return _targetDir; }
            set { _targetDir = value; }
        }

        /// <summary>
        /// Extra list with only filenames from a packed archive.
        /// </summary>
        /// <returns></returns>
        public List<string> GetListFromPack()
        {
            List<string> lstPack = new List<string>();
            // The ZipFile is opened to list entries and closed once they are read.
            ZipFile zf = new ZipFile(_zipFilename);

            foreach (ZipEntry z in zf)
            {
                // Directories are left out so the total matches the per-file events used for
                // progress.
                if (z.IsDirectory)
                {
                    // Ignore directories
                    continue;
                }
                lstPack.Add(z.Name);

            }
            zf.Close();
            return lstPack;
        }

        protected override void OnDoWork(DoWorkEventArgs e)
        {
            this.ExtractPack();
            base.OnDoWork(e);
        }

        /// <summary>
        /// Extract the files in a directory. Overwrites existing files.
        /// </summary>
        public void ExtractPack()
        {
            // The file count is the progress divisor; a zip with no files makes it zero and the
            // division in ProcessFile throw if any event fires.
            _totalFilesInZip = GetListFromPack().Count;
            _iCount = 0;
            // Report Progress
            _fze.ProcessFile = new ICSharpCode.SharpZipLib.Core.ProcessFileHandler(ProcessFile);

            // An empty filter string is passed through to FastZip as the file filter.
            _fz.ExtractZip(_zipFilename, _targetDir, "");

            ReportProgress(100);
        }

        private void ProcessFile(object sender, ICSharpCode.SharpZipLib.Core.ScanEventArgs e)
        {
            // Percent is taken before the increment: with 4 files the reports are 0, 25, 50 and
            // 75, and ExtractPack sends 100 at the end.
            int num = Math.Min(100, _iCount * 100 / _totalFilesInZip);
            _iCount++;
            ReportProgress(num, e.Name);
        }
    }
}
