/*
 * Checks that the RAR reader lists an archive's files, extracts them with their subfolders under
 * the target directory while reporting progress that ends at 100, and turns a bad-data error code
 * into a message but success into an empty string.
 */
using System.Collections.Generic;
using System.IO;
using Xunit;

namespace ComprUtils.Tests
{
    public class UnRarTests
    {
        [Fact]
        public void ListsExactlyTheFilesAndExtractsThemWithProgress()
        {
            // A random name under the temp folder gives each run its own fresh target directory.
            string target = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            var unrar = new UnRar { PackFilename = Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "data", "pack.rar"), TargetDir = target, WorkerReportsProgress = true };
            Assert.Equal(new List<string> { "c.txt", "docs/d.txt" }, unrar.GetListFromPack());

            var progress = new List<int>();
            unrar.ProgressChanged += (s, e) => progress.Add(e.ProgressPercentage);
            unrar.ExtractPack();

            Assert.Equal("content of c.txt", File.ReadAllText(Path.Combine(target, "c.txt")));
            Assert.Equal("content of docs/d.txt", File.ReadAllText(Path.Combine(target, "docs", "d.txt")));
            // Only the final report is checked, so intermediate steps may vary.
            Assert.Equal(100, progress[progress.Count - 1]);
        }

        [Fact]
        public void ProcessErrorDescribesAKnownCodeAndNothingForSuccess()
        {
            Assert.Equal("CRC error", UnRarInterop.ProcessError(UnRarInterop.ERAR_BAD_DATA));
            // Zero is success, so no message is produced.
            Assert.Equal("", UnRarInterop.ProcessError(0));
        }
    }
}
