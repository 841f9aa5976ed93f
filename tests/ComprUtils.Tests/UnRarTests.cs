using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using ICSharpCode.SharpZipLib.Checksum;
using Xunit;

namespace ComprUtils.Tests
{
    public class UnRarTests
    {
        /// <summary>
        /// Writes a RAR 4 archive whose entries are stored (method 0x30), one header per file.
        /// </summary>
        internal static void WriteRar(string path, params string[] names)
        {
            var rar = new List<byte>(Encoding.ASCII.GetBytes("Rar!\x1a\x07\0"));
            AddBlock(rar, 0x73, 0, new byte[6]);
            foreach (string name in names)
            {
                byte[] data = Encoding.ASCII.GetBytes("content of " + name);
                var crc = new Crc32();
                crc.Update(data);
                var body = new List<byte>();
                foreach (int field in new[] { data.Length, data.Length })
                    body.AddRange(BitConverter.GetBytes(field));
                body.Add(0);                                                    // host OS: MS-DOS
                body.AddRange(BitConverter.GetBytes((uint)crc.Value));
                body.AddRange(BitConverter.GetBytes(0x21000000));              // DOS time
                body.AddRange(new byte[] { 29, 0x30 });                         // version, method
                body.AddRange(BitConverter.GetBytes((short)name.Length));
                body.AddRange(BitConverter.GetBytes(0x20));                     // attributes
                body.AddRange(Encoding.ASCII.GetBytes(name.Replace('/', '\\')));
                AddBlock(rar, 0x74, 0x8000, body.ToArray());
                rar.AddRange(data);
            }
            AddBlock(rar, 0x7b, 0, new byte[0]);
            File.WriteAllBytes(path, rar.ToArray());
        }

        private static void AddBlock(List<byte> rar, byte type, ushort flags, byte[] body)
        {
            var header = new List<byte> { type };
            header.AddRange(BitConverter.GetBytes(flags));
            header.AddRange(BitConverter.GetBytes((short)(7 + body.Length)));
            header.AddRange(body);
            var crc = new Crc32();
            crc.Update(header.ToArray());
            rar.AddRange(BitConverter.GetBytes((short)crc.Value));
            rar.AddRange(header);
        }

        [Fact]
        public void ListsExactlyTheFilesAndExtractsThemWithProgress()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            string archive = Path.Combine(dir, "pack.rar");
            WriteRar(archive, "a.txt", "docs/b.txt");

            var unrar = new UnRar { PackFilename = archive, TargetDir = Path.Combine(dir, "out"), WorkerReportsProgress = true };
            Assert.Equal(new List<string> { "a.txt", "docs/b.txt" }, unrar.GetListFromPack());

            var progress = new List<int>();
            unrar.ProgressChanged += (s, e) => progress.Add(e.ProgressPercentage);
            unrar.ExtractPack();

            Assert.Equal("content of a.txt", File.ReadAllText(Path.Combine(dir, "out", "a.txt")));
            Assert.Equal("content of docs/b.txt", File.ReadAllText(Path.Combine(dir, "out", "docs", "b.txt")));
            Assert.Equal(100, progress[progress.Count - 1]);
        }

        [Fact]
        public void ProcessErrorDescribesAKnownCodeAndNothingForSuccess()
        {
            Assert.Equal("CRC error", UnRarInterop.ProcessError(UnRarInterop.ERAR_BAD_DATA));
            Assert.Equal("", UnRarInterop.ProcessError(0));
        }
    }
}
