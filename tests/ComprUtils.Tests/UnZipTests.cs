using System.Collections.Generic;
using System.IO;
using Xunit;

namespace ComprUtils.Tests
{
    public class UnZipTests
    {
        [Fact]
        public void ListsFilesWithoutFoldersAndExtractsThemWithProgress()
        {
            string target = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            var unzip = new UnZip { PackFilename = Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "data", "pack.zip"), TargetDir = target, WorkerReportsProgress = true };
            Assert.Equal(new List<string> { "a.txt", "docs/b.txt" }, unzip.GetListFromPack());
            // Listing closes the archive again: no handle of it is left open to share it with.
            File.Open(unzip.PackFilename, FileMode.Open, FileAccess.Read, FileShare.None).Dispose();

            // Called outside RunWorkerAsync, the worker raises ProgressChanged at once, in order.
            var progress = new List<int>();
            unzip.ProgressChanged += (s, e) => progress.Add(e.ProgressPercentage);
            unzip.ExtractPack();

            Assert.Equal("content of a.txt", File.ReadAllText(Path.Combine(target, "a.txt")));
            Assert.Equal("content of docs/b.txt", File.ReadAllText(Path.Combine(target, "docs", "b.txt")));
            Assert.Equal(new List<int> { 0, 50, 100 }, progress);
        }
    }
}
