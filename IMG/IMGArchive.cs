/*
 * Declares what an archive type must offer over an image file and its separate directory file:
 * extracting, adding, replacing and moving entries, merging another archive, rebuilding with
 * WinForms progress, and loading or saving the directory.
 */
using System;
using System.Windows.Forms;

namespace IMG
{
    public interface IMGArchive
    {
        bool extractPureFile(string output, int index);
        bool extractFile(string output, int index);
        bool mergeArchive(IMGArchive archive);
        bool addFile(string[] files);
        bool rebuild(ToolStripProgressBar pb);
        bool replaceFiles(int[] indexes, string[] files);
        bool rebuildDIR(int numRemovedItems);
        bool moveFilesToEnd(int[] indexes);
        void loadDIR();
        bool saveDIR();
        bool IsSanIMG { get; set; }
        void getGreatestOffset();
        int GreatestOffset { get; set; }
        void increaseArchiveFiles();
        void increaseArchiveFiles(int increaseAmount);
        DateTime IMGLastWrite { get; set; }
        DateTime DIRLastWrite { get; set; }
        /// <summary>
        /// Files has only a getter, so callers cannot replace the entry array through this
        /// interface.
        /// </summary>
        DIRItem[] Files { get; }
        string IMGFile { get; set; }
        string DIRFile { get; set; }
        string DebugMessages { get; set; }
    }
}
