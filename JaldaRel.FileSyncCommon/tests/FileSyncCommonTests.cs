/*
 * Tests FTFileSyncFolders' mapping between real folders, virtual paths of the form "{n}\\rest" and
 * folders on a drive. It also tests FTMyDocsFilter, which reads its skip rules from a settings
 * dictionary according to the folder type. The mapping tests use the host's real special folders.
 * The filter tests make files with chosen sizes and times in a temporary folder.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Xunit;
using Folders = JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders;

namespace JaldaRel.FileSyncCommon.Tests
{
    public class PathMappingTests
    {
        [Fact]
        public void MapsARealFolderToItsVirtualPathAndBack()
        {
            string music = FTFileSyncFolders.GetFolderPath(Folders.MyMusic);
            // The Guid-named folder is created under the real Music folder, and finally removes it
            // even when an assertion fails.
            string album = Path.Combine(music, "Album-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(album);
            try
            {
                string virtualPath = FTFileSyncFolders.GetVirtualEntryPath(album);
                // The real Music prefix is replaced by "{3}\\", so the stored path no longer
                // depends on this machine's folder layout.
                Assert.StartsWith("{3}\\", virtualPath);

                FTFileSyncFolders folders = new FTFileSyncFolders(new FTCustomFolders("", "", "", "", "", ""));
                // Mapping the virtual path back must reach the same existing folder, which proves
                // the round trip.
                string realPath = folders.GetRealEntryPath(virtualPath, Folders.MyMusic);
                Assert.True(Directory.Exists(realPath));
                Assert.EndsWith(Path.GetFileName(album), realPath);
            }
            finally
            {
                Directory.Delete(album);
            }
        }

        [Fact]
        public void AnOrdinaryFolderIsNotSpecialWhereTheSystemLacksAWindowsFolder()
        {
            FTCustomFolders custom = new FTCustomFolders("", "", "", "", "", "");
            string pictures = FTFileSyncFolders.GetFolderPath(Folders.MyPictures);
            Assert.False(FTFileSyncFolders.IsSpecialFolder(Path.Combine(pictures, "Holidays"), custom, "/media/stick", Folders.MyPictures));
        }

        [Fact]
        public void MapsAVirtualPathToTheDriveFolderOfItsType()
        {
            string drivePath = FTFileSyncFolders.GetDriveRealEntryPath("{4}\\Holidays", "/media/stick", Folders.MyPictures);
            // Worked example: "{4}\\Holidays" with drive "/media/stick" and MyPictures is built
            // from "/media/stick\\", then "Plug2Sync\\Files", then "[MyPictures]", then
            // "\\Holidays". The backslashes stay literal, so on a "/" host they are part of the
            // names.
            Assert.Equal(Path.Combine(Path.Combine("/media/stick\\", "Plug2Sync\\Files"), "[MyPictures]") + "\\Holidays", drivePath);

            // A path under another type's root lands in the drive's "my sync" folder of this type
            string foreign = FTFileSyncFolders.GetDriveRealEntryPath("{7}\\Tools", "/media/stick", Folders.MyMusic);
            // "{7}\\Tools" has a different root from MyMusic's. It lands in the drive's MyMusic
            // folder, joined with MySyncMusic and then the entry name.
            Assert.Equal(Path.Combine(FTFileSyncFolders.GetDriveFolderPath(Folders.MyMusic, "/media/stick"), FTFileSyncFolders.MySyncMusic, "Tools"), foreign);
        }
    }

    public class MyDocsFilterTests : IDisposable
    {
        /// <summary>
        /// Each test instance gets its own folder, which Dispose deletes together with its files.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "p2s-filter-" + Guid.NewGuid().ToString("N"));

        public MyDocsFilterTests()
        {
            Directory.CreateDirectory(folder);
        }

        public void Dispose()
        {
            Directory.Delete(folder, true);
        }

        /// <summary>
        /// Writes the given number of zero bytes, then sets the creation time and the write time to
        /// the same moment, so both agree whichever one the filter reads.
        /// </summary>
        private FileInfo MakeFile(string name, int bytes, DateTime written)
        {
            string path = Path.Combine(folder, name);
            File.WriteAllBytes(path, new byte[bytes]);
            File.SetCreationTime(path, written);
            File.SetLastWriteTime(path, written);
            return new FileInfo(path);
        }

        [Fact]
        public void SkipsMediaFilesUnlessTheSettingsSayOtherwise()
        {
            // The upper-case extension checks that matching media extensions ignores case.
            FileInfo song = MakeFile("song.MP3", 10, DateTime.Now);
            FileInfo letter = MakeFile("letter.txt", 10, DateTime.Now);

            // An empty dictionary leaves every setting at its default, and under the defaults
            // media files in MyDocuments are skipped.
            FTMyDocsFilter defaults = new FTMyDocsFilter(new Dictionary<string, object>(), Folders.MyDocuments);
            Assert.True(defaults.IsFiltered(song));
            Assert.False(defaults.IsFiltered(letter));

            // Settings keys start with a prefix for the folder type, here "MyMus" for MyMusic.
            // Setting the media skip to false turns it off.
            FTMyDocsFilter music = new FTMyDocsFilter(new Dictionary<string, object> { { "MyMusSkipMediaFiles", false } }, Folders.MyMusic);
            Assert.False(music.IsFiltered(song));
        }

        [Fact]
        public void SkipsFilesAtOrOverTheSizeInItsUnits()
        {
            // Worked example: size "1" with units 0 sets the limit at 1024 bytes. The 1023-byte
            // file passes, and the 1024-byte file, exactly at the limit, is skipped.
            FileInfo small = MakeFile("small.txt", 1023, DateTime.Now);
            FileInfo large = MakeFile("large.txt", 1024, DateTime.Now);
            Dictionary<string, object> settings = new Dictionary<string, object>
            {
                { "MyPicsSkipLargeFiles", true }, { "MyPicsSkipFilesSize", "1" }, { "MyPicsSkipFileSizeUnits", 0 }
            };
            FTMyDocsFilter kilobytes = new FTMyDocsFilter(settings, Folders.MyPictures);
            Assert.False(kilobytes.IsFiltered(small));
            Assert.True(kilobytes.IsFiltered(large));

            // Units 1 is a larger unit than units 0, so the same 1024-byte file now falls under
            // the limit and passes.
            settings["MyPicsSkipFileSizeUnits"] = 1;
            Assert.False(new FTMyDocsFilter(settings, Folders.MyPictures).IsFiltered(large));
        }

        [Fact]
        public void SkipsFilesNotChangedWithinTheSyncPeriod()
        {
            // The period is counted in days. With 7, a file last written 8 days ago is skipped and
            // one written 6 days ago is kept.
            FTMyDocsFilter lastWeek = new FTMyDocsFilter(new Dictionary<string, object> { { "OtherSyncPeriod", 7 } }, Folders.Other);
            Assert.True(lastWeek.IsFiltered(MakeFile("old.txt", 1, DateTime.Now.AddDays(-8))));
            Assert.False(lastWeek.IsFiltered(MakeFile("new.txt", 1, DateTime.Now.AddDays(-6))));
        }
    }
}
