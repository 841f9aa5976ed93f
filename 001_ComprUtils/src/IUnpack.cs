using System.Collections.Generic;

namespace ComprUtils
{
    /// <summary>
    /// Shared shape of the ZIP and RAR unpackers; set PackFilename and TargetDir before listing or
    /// extracting.
    /// </summary>
    public interface IUnpack
    {
        /// <summary>
        /// Directory where the files will be unpacked.
        /// </summary>
        string TargetDir { get; set; }
        /// <summary>
        /// The packed filename with full path.
        /// </summary>
        string PackFilename { get; set; }
        /// <summary>
        /// Start the extraction
        /// </summary>
        void ExtractPack();
        /// <summary>
        /// Extra list with only filenames from a packed archive.
        /// </summary>
        /// <returns></returns>
        List<string> GetListFromPack();
    }
}
