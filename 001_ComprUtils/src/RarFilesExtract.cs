using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.IO;
using System.ComponentModel;

namespace ComprUtils 
{
    /// <summary>
    /// RAR_VOL_ASK - Ask for next volume. 
    /// RAR_VOL_NOTIFY - Notify about switching to next volume.
    /// </summary>
    public enum RarVol
    {
        /// <remarks/>
        RAR_VOL_ASK,
        /// <remarks/>
        RAR_VOL_NOTIFY,
    };

    /// <summary>
    /// RAR_OM_LIST - open mode list.
    /// RAR_OM_EXTRACT - open mode extract.
    /// </summary>
    public enum RarOpenMode
    {
        /// <remarks/>
        RAR_OM_LIST,
        /// <remarks/>
        RAR_OM_EXTRACT,
    };

    /// <summary>
    /// RAR_OP_SKIP - Operations skip files.
    /// RAR_OP_TEST - operation test.
    /// RAR_OP_EXTRACT - operation exctract.
    /// </summary>
    public enum RarOperations
    {
        /// <remarks/>
        RAR_OP_SKIP,
        /// <remarks/>
        RAR_OP_TEST,
        /// <remarks/>
        RAR_OP_EXTRACT
    };

    /// <summary>
    /// UCM_CHANGEVOLUME - change volume, 
    /// UCM_PROCESSDATA - process data.
    ///  UCM_NEEDPASSWORD - need password.
    /// </summary>
    public enum RarCallbackMessages
    {
        /// <remarks/>
        UCM_CHANGEVOLUME,
        /// <remarks/>
        UCM_PROCESSDATA,
        /// <remarks/>
        UCM_NEEDPASSWORD
    };

    /// <summary>
    /// RAROpenArchiveData contains the parameters which will be used to open
    ///  an archive.
    ///  ArcName - archive name.
    ///  OpenMode - open mode, RAR_OM_LIST or RAR_OM_EXTRACT.
    ///  OpenResult - reulst archive opening.
    ///  CmtBuf - buffer for archive comment.
    ///  CmtBufSize - comment buffer size.
    ///  CmtSize - number of bytes placed in the CmtBuf.
    ///  CmtState - CmtState parameter set to 1 if the comment was read successfully,
    ///             to 0 if the archive does not contain a comment, to -1 or an error code
    ///             if the comment read failed.
    /// </summary>
    public struct RAROpenArchiveData
    {
        /// <remarks/>

        [MarshalAs(UnmanagedType.LPStr)]
        public String ArcName;
        /// <remarks/>
        public uint OpenMode;
        /// <remarks/>
        public uint OpenResult;
        /// <remarks/>
        [MarshalAs(UnmanagedType.LPStr)]
        public string CmtBuf;
        /// <remarks/>
        public uint CmtBufSize;
        /// <remarks/>
        public uint CmtSize;
        /// <remarks/>
        public uint CmtState;
    };

    /// <summary>
    /// RAROpenArchiveData contains the parameters which will be used to open
    ///  an archive.
    ///  ArcName - archive name.
    ///  OpenMode - open mode, RAR_OM_LIST or RAR_OM_EXTRACT.
    ///  OpenResult - reulst archive opening.
    ///  CmtBuf - buffer for archive comment.
    ///  CmtBufSize - comment buffer size.
    ///  CmtSize - number of bytes placed in the CmtBuf.
    ///  CmtState - CmtState parameter set to 1 if the comment was read successfully,
    ///             to 0 if the archive does not contain a comment, to -1 or an error code
    ///             if the comment read failed.
    ///   Flags - Archive flags.
    /// </summary>
    public struct RAROpenArchiveDataEx
    {
        /// <remarks/>

        [MarshalAs(UnmanagedType.LPStr)]
        public String ArcName;

        /// <summary>
        /// The DLL receives this field as an ANSI string just like ArcName, so only names in the
        /// current code page reach it.
        /// </summary>
        [MarshalAs(UnmanagedType.LPStr)]
        public String ArcNameW;

        /// <remarks/>
        public RarOpenMode OpenMode;
        /// <remarks/>
        public uint OpenResult;
        /// <remarks/>
        [MarshalAs(UnmanagedType.LPStr)]
        public string CmtBuf;
        /// <remarks/>
        public uint CmtBufSize;
        /// <remarks/>
        public uint CmtSize;
        /// <remarks/>
        public uint CmtState;
        /// <remarks/>
        public uint Flags;
        /// <remarks/>
        public uint Reserved1;
        /// <remarks/>
        public uint Reserved2;
        /// <remarks/>
        public uint Reserved3;
        /// <remarks/>
        public uint Reserved4;
        /// <remarks/>
        public uint Reserved5;
        /// <remarks/>
        public uint Reserved6;
    };

    /// <summary>
    /// RARHeaderData - Archive data description.
    /// RARHeaderDataEx - Archive extended data description.
    /// RARHeaderDataEx - contains archive header data.
    /// FileName - filename in this PACKED filesystem
    /// Flags - can be 0 = continue prev,
    ///                EA=      iE<<5
    ///                DIRECTORY   5
    ///                SOLID       4
    ///                PASSWORD    2
    ///                SPLITAFER   1
    ///                SPLITBEFORE 0
    /// PackSize - Size of the packed data.
    /// UnpSize - Size of the unpackeddata.
    /// Method - Pack Method.
    /// FileCRC - File CRC.
    /// FileTime - file time, in the DOS format.
    /// UnpVer - the version needed to unpack.
    /// FileAttr - File attributes.
    /// CmtBuf = Buffer to receive comments.
    /// CmtBufSize - Size of the buffer to receive comments.
    /// CmtSize - Number of bytes in the CmtBuf.
    /// CmtState - State of the comment:
    ///           1 - comment is read to the buffer.
    ///           0 - comment is absent.
    ///           -1 or error code - comment is larger then the dst buffer.
    /// </summary>
    public struct RARHeaderData
    {
        /// <remarks/>
        [MarshalAs(UnmanagedType.LPStr, SizeConst = 260)]
        public string FileName;

        /// <remarks/>
        [MarshalAs(UnmanagedType.LPStr, SizeConst = 260)]
        public string FileNameW;

        /// <remarks/>
        [MarshalAs(UnmanagedType.LPStr, SizeConst = 260)]
        public string CmdBuf;

        /// <remarks/>
        [MarshalAs(UnmanagedType.LPStr, SizeConst = 1044)]
        public string Reserved;

        /// <remarks/>
        public uint Flags;
        /// <remarks/>
        public uint PackSize;
        /// <remarks/>
        public uint PackSizeHigh;
        /// <remarks/>
        public uint UnpSize;
        /// <remarks/>
        public uint UnpSizeHigh;
        /// <remarks/>
        public uint HostOS;
        /// <remarks/>
        public uint FileCRC;
        /// <remarks/>
        public uint FileTime;
        /// <remarks/>
        public uint UnpVer;
        /// <remarks/>
        public uint Method;
        /// <remarks/>
        public uint FileAttr;
        /// <remarks/>
        public uint CmtSize;
        /// <remarks/>
        public uint CmtState;
    };

    /// <summary>
    /// This structure is used in RARReadHeaderEx. The DLL fills it in place: the names are inline
    /// arrays of 1024 ANSI or 1024 two-byte wide characters, in the DLL's field order.
    /// </summary>
    public struct RARHeaderDataEx
    {
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 1024)]
        public string ArcName;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1024)]
        public ushort[] ArcNameW;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 1024)]
        public string FileName;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1024)]
        public ushort[] FileNameW;

        /// <remarks/>
        public uint Flags;
        /// <remarks/>
        public uint PackSize;
        /// <remarks/>
        public uint PackSizeHigh;
        /// <remarks/>
        public uint UnpSize;
        /// <remarks/>
        public uint UnpSizeHigh;
        /// <remarks/>
        public uint HostOS;
        /// <remarks/>
        public uint FileCRC;
        /// <remarks/>
        public uint FileTime;
        /// <remarks/>
        public uint UnpVer;
        /// <remarks/>
        public uint Method;
        /// <remarks/>
        public uint FileAttr;
        [MarshalAs(UnmanagedType.LPStr)]
        public string CmtBuf;
        /// <remarks/>
        public uint CmtBufSize;
        /// <remarks/>
        public uint CmtSize;
        /// <remarks/>
        public uint CmtState;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1024)]
        public uint[] Reserved;
    };

    /// <summary>
    /// Thin P/Invoke wrapper over unrar.dll plus a console test; every handle it opens must go to
    /// RARCloseArchive exactly once.
    /// </summary>
    public class UnRarInterop
    {
        /// <summary>
        /// Process RAR archive.
        /// ArchiveData - RAR open parametrs.
        /// Return - HANDLE on rar archive.
        /// </summary>
        [DllImport("unrar.dll")]
        public static extern IntPtr RAROpenArchive(ref RAROpenArchiveData ArchiveData);

        /// <summary>
        /// Close RAR archive and release allocated resources.
        /// hArcData - RAR archive handle obtained from RAROpenArchive or RAROpenArchiveEx.
        /// </summary>
        [DllImport("unrar.dll")]
        public static extern int RARCloseArchive(IntPtr hArcData);

        /// <summary>
        /// Read file header from RAR archive.
        /// hArcData - RAR archive handle obtained from RAROpenArchive.
        /// HeaderData - file header description.
        /// Return - error code.
        /// </summary>
        [DllImport("unrar.dll")]
        public static extern int RARReadHeader(IntPtr hArcData, ref RARHeaderData HeaderData);

        /// <summary>
        /// Open RAR archive and allocate memory structures.
        /// ArchiveData - RAR open parametrs.
        /// </summary>
        [DllImport("unrar.dll")]
        public static extern IntPtr RAROpenArchiveEx(ref RAROpenArchiveDataEx ArchiveData);

        /// <summary>
        /// Read file header from RAR archive.
        /// hArcData - RAR archive handle obtained from RAROpenArchiveEx.
        /// HeaderData - extended file header description.
        /// </summary>
        [DllImport("unrar.dll")]
        public static extern int RARReadHeaderEx(IntPtr hArcData, ref RARHeaderDataEx HeaderData);

        /// <summary>
        /// Perform the specified operation(RAR_XXX_) with the current
        /// file in the RAR archive.
        /// hArcData - RAR archive handle obtained from RAROpenArchive or RAROpenArchiveEx.
        /// Operation - processing operation for file RAR_OP_SKIP, RAR_OP_TEST, RAR_OP_EXTRACT.
        /// DestPath - destination path.
        /// DestName - destination file name.
        /// </summary>
        [DllImport("unrar.dll")]
        public static extern int RARProcessFile(IntPtr hArcData, RarOperations Operation, String DestPath, String DestName);

        /// <summary>
        /// Get UnRAR DLL version.
        /// Version of DLL in the high word, rrevision in the low word.
        /// For example, if DLL version is 2.50, result will be 0x00020032.
        /// </summary>
        [DllImport("unrar.dll")]
        public static extern int RARGetDllVersion();

        /// <summary>
        /// Set password to decrypt the current file.
        /// hArcData - RAR archive handle obtained from RAROpenArchive or RAROpenArchiveEx.
        /// Password - password.
        /// </summary>
        [DllImport("unrar.dll")]
        public static extern int RARSetPassword(IntPtr hArcData, String ArchivePwd);

        /// <summary>
        /// RAROpenArchive - open archive result.
        /// </summary>
        public const int ERAR_END_ARCHIVE = 10;
        /// <summary>
        /// Not enough memory.
        /// </summary>
        public const int ERAR_NO_MEMORY = 11;
        /// <summary>
        /// Damaged data.
        /// </summary>
        public const int ERAR_BAD_DATA = 12;
        /// <summary>
        /// Bad archive.
        /// </summary>
        public const int ERAR_BAD_ARCHIVE = 13;
        /// <summary>
        /// Unknown format.
        /// </summary>
        public const int ERAR_UNKNOWN_FORMAT = 14;
        /// <summary>
        /// Open file error.
        /// </summary>
        public const int ERAR_EOPEN = 15;
        /// <summary>
        /// Create file error.
        /// </summary>
        public const int ERAR_ECREATE = 16;
        /// <summary>
        /// Close file error.
        /// </summary>
        public const int ERAR_ECLOSE = 17;
        /// <summary>
        /// Read file error.
        /// </summary>
        public const int ERAR_EREAD = 18;
        /// <summary>
        /// Write file error.
        /// </summary>
        public const int ERAR_EWRITE = 19;
        /// <summary>
        /// Archive comment was too large for CmtBuf and was truncated.
        /// </summary>
        public const int ERAR_SMALL_BUF = 20;

        /// <summary>
        /// Callback prototype.
        /// </summary>
        public delegate int RarCallbackProcDelegate(RarCallbackMessages msg, IntPtr UserData, IntPtr P1, int P2);

        /// <summary>
        /// Set user callback.
        /// Allows a program to report its state or prompt a user for additional information.
        /// </summary>
        [DllImport("unrar.dll")]
        public static extern int RARSetCallback(IntPtr hArcData, RarCallbackProcDelegate RarCallbackProc, IntPtr UserData);

        /// <summary>
        /// Main commandline RAR Decompress.
        /// </summary>
        [STAThread]
        private static void Main(string[] args)
        {
            // The same handle variable is reused for the list pass and the extract pass, so the
            // first must be closed before the second open overwrites it.
            IntPtr iRAR;                    // RAR Handle

            // Status starts at 0 so the loop body runs at least once; any nonzero return from a
            // read ends it.
            int iStatus = 0;
            int iStatus2 = 0;
            string sTarget = null;

            string sDirName;

            RARHeaderDataEx header = new RARHeaderDataEx();
            RAROpenArchiveDataEx archiveData = new RAROpenArchiveDataEx();

            // The archive path is fixed here; the target folder is derived from it, so files
            // unpack beside the archive.
            archiveData.ArcName = @"x:\temp\TestUnrar\ScreenSaver1.rar";
            sDirName = Path.GetDirectoryName(archiveData.ArcName) + "\\";

            // List 
            archiveData.CmtBuf = String.Empty.PadLeft(16 * 1024, ' ');
            // Size in characters must match the padded buffer above: 16 * 1024 = 16384.
            archiveData.CmtBufSize = 16 * 1024;

            // The header gets its own comment buffer of the same 16384 size.
            header.CmtBuf = String.Empty.PadLeft(16 * 1024, ' ');
            header.CmtBufSize = 16 * 1024;

            archiveData.OpenMode = RarOpenMode.RAR_OM_LIST;
            // Open in list mode first so the names can be read without writing anything.
            iRAR = RAROpenArchiveEx(ref archiveData);

            Console.WriteLine("OpenResult: {0}", archiveData.OpenResult);
            Console.WriteLine("CmtState: {0}", archiveData.CmtState);

            List<string> listFilesInPackage = new List<string>();

            // Only a read that succeeded adds its name; the read that ends the loop adds none.
            while (iStatus == 0)
            {
                iStatus = RARReadHeaderEx(iRAR, ref header);
                if (iStatus == 0)
                    listFilesInPackage.Add(header.FileName);

                Console.WriteLine(header.FileName);
                // RAR_OP_TEST moves the DLL on to the next header; without a process call after
                // each read the loop would not advance.
                iStatus2 = RARProcessFile(iRAR, RarOperations.RAR_OP_TEST, sDirName, sTarget);
            }

            // The close result replaces iStatus; when close returns 0 the extract loop below runs,
            // otherwise it is skipped entirely.
            iStatus = RARCloseArchive(iRAR);

            // Extract
            //////////////////////////

            archiveData.OpenMode = RarOpenMode.RAR_OM_EXTRACT;
            // The same open data is reused with only the mode changed, so ArcName and the comment
            // buffer carry over from the list pass.
            iRAR = RAROpenArchiveEx(ref archiveData);

            // The delegate is held in a local, and kept alive past the loop, so it stays reachable
            // while the DLL calls back into it.
            RarCallbackProcDelegate delegatePt = new RarCallbackProcDelegate(RarCallbackProc);
            // The handle itself is passed as UserData so the callback can set a password on the
            // right archive.
            RARSetCallback(iRAR, delegatePt, iRAR);

            while (iStatus == 0)
            {
                iStatus = RARReadHeaderEx(iRAR, ref header);
                iStatus2 = RARProcessFile(iRAR, RarOperations.RAR_OP_EXTRACT, sDirName, sTarget);
                // Each per-file result is printed if it matches a known error code; other values
                // return an empty string silently.
                ProcessError(iStatus2);
            }
            GC.KeepAlive(delegatePt);
            // The loop ends on a nonzero read status, usually ERAR_END_ARCHIVE, which has no case
            // below and prints nothing.
            ProcessError(iStatus);

            Console.WriteLine(header.FileName);
            iStatus = RARCloseArchive(iRAR);
            Console.WriteLine("Status: {0}", iStatus);
        } // void Main...

        /// <summary>
        /// Writes the message to the console and hands it back so callers can return it in one
        /// step.
        /// </summary>
        private static string Erro(string Msg)
        {
            Console.WriteLine(Msg);
            return Msg;
        }

        /// <summary>
        /// Main callback prototype.
        /// </summary>
        /// <param name="msg"></param>
        /// <param name="UserData"></param>
        /// <param name="P1"></param>
        /// <param name="P2"></param>
        /// <return>
        ///  UCM_CHANGEVOLUME - P2 value is RAR_VOL_ASK if program must return the next volume name
        ///  or abort or RAR_VOL_NOTIFY to notify about next volume.Returns 1 to continue extract the file.
        ///  UCM_PROCESSDATA  allows Unrar.dll to pass an unpacked data byte P1 of size P2 to the program for 
        ///  processing or displaying.Returns 1 to continue extraction or 0 to cancel the archive reading.
        ///  UCM_NEEDPASSWORD allows Unrar.dll to request the user defined password which size must not exceed
        /// P2 bytes.Returns 1 to continue extraction or 0 to cancel the archive reading.
        /// </return>
        private static int RarCallbackProc(RarCallbackMessages msg, IntPtr UserData, IntPtr P1, int P2)
        {
            // Zero is the default return, so only a volume that is missing (RAR_VOL_ASK) cancels.
            int iReturn = 0;

            switch (msg)
            {
                case RarCallbackMessages.UCM_CHANGEVOLUME:
                    if (P2 == (int)RarVol.RAR_VOL_NOTIFY)
                        iReturn = 1;	// the next volume was found: continue
                    break;
                case RarCallbackMessages.UCM_PROCESSDATA:
                    iReturn = 1;	// continue extraction
                    break;
                case RarCallbackMessages.UCM_NEEDPASSWORD:
                    // The password is fixed text; it goes into the DLL's buffer P1 (at most P2 bytes
                    // with its ending zero) and through RARSetPassword on the handle in UserData.
                    string sPass = "<archive-password>";
                    RARSetPassword(UserData, sPass);
                    WritePassword(P1, P2, sPass);
                    iReturn = 1;
                    break;
                default:
                    iReturn = 1;
                    break;
            }
            return iReturn;
        }

        /// <summary>
        /// Writes a password into the buffer P1 that a UCM_NEEDPASSWORD callback receives: at most
        /// P2 bytes in the current code page, its ending zero included.
        /// </summary>
        internal static void WritePassword(IntPtr P1, int P2, string password)
        {
            byte[] bPass = System.Text.Encoding.Default.GetBytes(password);
            int length = Math.Min(bPass.Length, P2 - 1);
            Marshal.Copy(bPass, 0, P1, length);
            Marshal.WriteByte(P1, length, 0);
        }

        /// <summary>
        /// Processing error found during extraction.
        /// </summary>
        /// <param name="ErroNum"></param>
        /// <returns>error description.</returns>
        public static string ProcessError(int ErroNum)
        {
            // Only the listed error codes produce a message; 0, ERAR_END_ARCHIVE, ERAR_NO_MEMORY
            // and ERAR_SMALL_BUF fall through to the empty string.
            switch (ErroNum)
            {
                case ERAR_UNKNOWN_FORMAT:
                    return Erro("Unknown archive format");
                case ERAR_BAD_ARCHIVE:
                    return Erro("Bad volume");
                case ERAR_ECREATE:
                    return Erro("File create error");
                case ERAR_EOPEN:
                    return Erro("Volume open error");
                case ERAR_ECLOSE:
                    return Erro("File close error");
                case ERAR_EREAD:
                    return Erro("Read error");
                case ERAR_EWRITE:
                    return Erro("Write error");
                case ERAR_BAD_DATA:
                    return Erro("CRC error");
            }
            return "";
        }
    }

    /// <summary>
    /// Start decompressing rar archive.
    /// </summary>
    public class UnRar : BackgroundWorker, IUnpack
    {
        /// <summary>
        /// Status fields live on the instance and are never reset, so after one list pass iStatus
        /// stays nonzero unless the close returns 0.
        /// </summary>
        private IntPtr lHandle;                    // RAR Handle
        private int iStatus;
        private int iStatus2;

        private int _iCount;
        private string _rarFilename;
        private string _currFile;
        private string _targetDir;

        /// <summary>
        /// Header and open structs are reused across calls; buffers are set up once in the
        /// constructor.
        /// </summary>
        private RARHeaderDataEx _uHeader = new RARHeaderDataEx();
        private RAROpenArchiveDataEx _uRAR = new RAROpenArchiveDataEx();

        /// <summary>
        /// The callback registered with the DLL; held here so it is not collected while the DLL
        /// can still call it.
        /// </summary>
        private UnRarInterop.RarCallbackProcDelegate _delegatePt;

        public UnRar()
            : base()
        {

            // 16384-character comment buffers for the archive and for each header, with sizes to
            // match.
            _uRAR.CmtBuf = String.Empty.PadLeft(16 * 1024, ' ');
            _uRAR.CmtBufSize = 16 * 1024;
            _uRAR.OpenMode = RarOpenMode.RAR_OM_LIST;

            _uHeader.CmtBuf = String.Empty.PadLeft(16 * 1024, ' ');
            _uHeader.CmtBufSize = 16 * 1024;

        }

        public string CurrFile
        {
            get { return _currFile; }
        }

        /// <summary>
        /// The packed filename with full path.
        /// </summary>
        public string PackFilename
        {
            get { return _rarFilename; }
            set { _rarFilename = value; }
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
            List<string> listFilesInPackage = new List<string>();

            // Extract List with filenames from archive.
            _uRAR.ArcName = PackFilename;
            _uRAR.OpenMode = RarOpenMode.RAR_OM_LIST;
            lHandle = UnRarInterop.RAROpenArchiveEx(ref _uRAR);

            // Only a read that succeeded adds its name; the read that ends the loop adds none.
            while (iStatus == 0)
            {
                iStatus = UnRarInterop.RARReadHeaderEx(lHandle, ref _uHeader);
                if (iStatus == 0)
                    listFilesInPackage.Add(_uHeader.FileName);

                Console.WriteLine(_uHeader.FileName);
                iStatus2 = UnRarInterop.RARProcessFile(lHandle, RarOperations.RAR_OP_TEST, _targetDir, null);
            }

            // A successful close returns 0 into iStatus, which is what lets the extract loop in
            // ExtractPack start.
            iStatus = UnRarInterop.RARCloseArchive(lHandle);
            return listFilesInPackage;
        }

        /// <summary>
        /// Extract the files in a directory. Skips files that are already there.
        /// </summary>
        public void ExtractPack()
        {
            _uRAR.ArcName = PackFilename;
            // The list is only used for its count as the progress divisor; an empty list would
            // make the division below throw.
            List<string> lFiles = GetListFromPack();
            _iCount = 0;
            ReportProgress(0);
            _uRAR.OpenMode = RarOpenMode.RAR_OM_EXTRACT;
            lHandle = UnRarInterop.RAROpenArchiveEx(ref _uRAR);

            while (iStatus == 0)
            {
                iStatus = UnRarInterop.RARReadHeaderEx(lHandle, ref _uHeader);
                // Existence is checked where the file would be extracted, in the target directory.
                _currFile = Path.Combine(_targetDir, _uHeader.FileName);

                _delegatePt = new UnRarInterop.RarCallbackProcDelegate(RarCallbackProc);
                // The callback is registered again for each file with a fresh delegate; the handle
                // travels as UserData for the password call.
                UnRarInterop.RARSetCallback(lHandle, _delegatePt, lHandle);

                // A file already present at that path is skipped rather than extracted.
                RarOperations operation = (File.Exists(_currFile) ? RarOperations.RAR_OP_SKIP : RarOperations.RAR_OP_EXTRACT);
                iStatus2 = UnRarInterop.RARProcessFile(lHandle, operation, _targetDir, null);

                // Progress is reported before the count rises, so the first file shows 0%; with 4
                // listed names the files show 0, 25, 50 and 75, and the closing call sends 100.
                ReportProgress( Math.Min(100, _iCount * 100 / lFiles.Count), _uHeader.FileName );
                _iCount++;
            }
            ReportProgress(100);
            iStatus = UnRarInterop.RARCloseArchive(lHandle);
        }

        /// <summary>
        /// Runs on the worker thread, so ReportProgress here needs WorkerReportsProgress set by the
        /// caller.
        /// </summary>
        protected override void OnDoWork(DoWorkEventArgs e)
        {
            this.ExtractPack();
            base.OnDoWork(e);
        }

        private int RarCallbackProc(RarCallbackMessages msg, IntPtr UserData, IntPtr P1, int P2)
        {
            int iReturn = 0;

            switch (msg)
            {
                case RarCallbackMessages.UCM_CHANGEVOLUME:
                    if (P2 == (int)RarVol.RAR_VOL_NOTIFY)
                        iReturn = 1;	// the next volume was found: continue
                    break;
                case RarCallbackMessages.UCM_PROCESSDATA:
                    iReturn = 1;	// continue extraction
                    break;
                case RarCallbackMessages.UCM_NEEDPASSWORD:
                    // The prompt opens from the worker thread; an empty or cancelled box sends an
                    // empty password.
                    string sPass = Microsoft.VisualBasic.Interaction.InputBox("Enter Password to decompress " + _uHeader.FileName,"RAR protected file","",500,300);
                    // The handle was registered as UserData, so the password goes to the archive
                    // being extracted; it is also written to the DLL's buffer P1 of P2 bytes.
                    UnRarInterop.RARSetPassword(UserData, sPass);
                    UnRarInterop.WritePassword(P1, P2, sPass);
                    iReturn = 1;
                    break;
                default:
                    iReturn = 1;
                    break;
            }
            return iReturn;

        }

    }
}
