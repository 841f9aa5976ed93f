using System;
using ComprUtils;

namespace ComprUtils.Example
{
    /// <summary>
    /// Lists the archive named first on the command line, then extracts it into the folder named
    /// second, printing the progress that the worker reports.
    /// </summary>
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length != 2)
            {
                Console.WriteLine("usage: Example.exe ARCHIVE.zip|ARCHIVE.rar TARGETDIR");
                return 1;
            }
            IUnpack unpack = args[0].EndsWith(".rar") ? (IUnpack)new UnRar() : new UnZip();
            unpack.PackFilename = args[0];
            unpack.TargetDir = args[1];
            foreach (string name in unpack.GetListFromPack())
                Console.WriteLine(name);

            // Called directly rather than through RunWorkerAsync, the worker reports its progress
            // on this thread, in order.
            var worker = (System.ComponentModel.BackgroundWorker)unpack;
            worker.WorkerReportsProgress = true;
            worker.ProgressChanged += (s, e) => Console.WriteLine("{0,3}% {1}", e.ProgressPercentage, e.UserState);
            unpack.ExtractPack();
            return 0;
        }
    }
}
