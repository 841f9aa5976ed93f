using System.Collections.Generic;
using System.IO;
using System.Text;
using ICSharpCode.SharpZipLib.Zip;
using Xunit;

namespace ComprUtils.Tests
{
    public class UnZipTests
    {
        [Fact]
        public void ListsFilesWithoutFoldersAndExtractsThemWithProgress()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            string zip = Path.Combine(dir, "pack.zip");
            using (var zs = new ZipOutputStream(File.Create(zip)))
            {
                zs.PutNextEntry(new ZipEntry("docs/"));
                foreach (var name in new[] { "a.txt", "docs/b.txt" })
                {
                    zs.PutNextEntry(new ZipEntry(name));
                    byte[] data = Encoding.ASCII.GetBytes("content of " + name);
                    zs.Write(data, 0, data.Length);
                }
            }

            var unzip = new UnZip { PackFilename = zip, TargetDir = Path.Combine(dir, "out"), WorkerReportsProgress = true };
            Assert.Equal(new List<string> { "a.txt", "docs/b.txt" }, unzip.GetListFromPack());

            // Called outside RunWorkerAsync, the worker raises ProgressChanged at once, in order.
            var progress = new List<int>();
            unzip.ProgressChanged += (s, e) => progress.Add(e.ProgressPercentage);
            unzip.ExtractPack();

            Assert.Equal("content of a.txt", File.ReadAllText(Path.Combine(dir, "out", "a.txt")));
            Assert.Equal("content of docs/b.txt", File.ReadAllText(Path.Combine(dir, "out", "docs", "b.txt")));
            Assert.Equal(new List<int> { 0, 50, 100 }, progress);
        }
    }
}
