/*
 * Tests the drive database through FTDriveDbProvider, using a fresh temporary folder as the drive.
 * It covers sync IDs per computer and drive, and ignored file folders, including how a computer
 * without records of its own takes a partner's choices. It also covers custom folders by type and
 * ignored Outlook folders per store pair. Where a test opens a second provider, the first is
 * disposed before the second opens the same folder.
 */
using System;
using System.Collections.Generic;
using System.IO;
using JaldaRel.FileSyncCommon;
using Xunit;

namespace JaldaRel.DriveDatabase.Tests
{
    public class DriveDatabaseTests : IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so the Guid gives every test its own folder
        /// and its own database file.
        /// </summary>
        private readonly string drive = Path.Combine(Path.GetTempPath(), "p2s-drive-" + Guid.NewGuid().ToString("N"));

        public DriveDatabaseTests()
        {
            Directory.CreateDirectory(drive);
        }

        public void Dispose()
        {
            // The recursive delete also removes the Plug2Sync folders and database that the
            // providers created beneath the drive folder.
            Directory.Delete(drive, true);
        }

        private static FTFileSyncFolders FileSyncFolders()
        {
            // All six custom folder values are empty strings, so no custom locations are set up
            // for these tests.
            return new FTFileSyncFolders(new FTCustomFolders("", "", "", "", "", ""));
        }

        [Fact]
        public void KeepsIgnoredFileFoldersPerComputerAndDrive()
        {
            int dataType = (int)FTFileSyncFolders.FTSpecialFolders.MyDocuments;
            using (FTDriveDbProvider db = new FTDriveDbProvider(drive))
            {
                // AddSyncID returns a positive ID, and a repeated computer and drive pair gets the
                // same ID back rather than a new one.
                int syncID = db.AddSyncID("PC-1", "DRIVE-1");
                Assert.True(syncID > 0);
                Assert.Equal(syncID, db.AddSyncID("PC-1", "DRIVE-1"));
                // The arguments are the real path, the ignored flag, the sync ID, the folder type
                // and the virtual path. The virtual path "{2}\\Old" is what lets another computer
                // map the record onto its own Documents folder.
                db.AddIgnoredFolderFiles("/home/u/Documents/Old", true, syncID, dataType, "{2}\\Old");
                db.AddIgnoredFolderFiles("/home/u/Documents/Work", false, syncID, dataType, "{2}\\Work");
            }

            // The database lives at Plug2Sync/Data/Plug2Sync.db under the drive root. The second
            // provider reopens that file, so the records must survive the first provider's
            // disposal.
            Assert.True(File.Exists(Path.Combine(drive, "Plug2Sync", "Data", "Plug2Sync.db")));
            using (FTDriveDbProvider db = new FTDriveDbProvider(drive))
            {
                bool partners;
                Dictionary<string, FTIgnoredFolder> folders = db.GetIgnoredFileFolders("PC-1", "DRIVE-1", dataType, FileSyncFolders(), out partners);
                Assert.False(partners);
                Assert.True(folders["/home/u/Documents/Old"].IsIgnored);
                Assert.False(folders["/home/u/Documents/Work"].IsIgnored);

                // Another computer without records of its own takes the partner's choice, by virtual path
                folders = db.GetIgnoredFileFolders("PC-2", "DRIVE-1", dataType, FileSyncFolders(), out partners);
                // partners comes back true when the result was taken from another computer's
                // records on the same drive.
                Assert.True(partners);
                string documents = FTFileSyncFolders.GetFolderPath(FTFileSyncFolders.FTSpecialFolders.MyDocuments);
                // The key is rebuilt on this machine from the virtual path: "{2}" becomes the
                // local Documents path and the backslash is kept. So the key ends in "\Old" even
                // on a host whose separator is "/".
                Assert.True(folders[documents + "\\Old"].IsIgnored);
            }
        }

        [Fact]
        public void UnignoringAFolderUpdatesItsRecord()
        {
            int dataType = (int)FTFileSyncFolders.FTSpecialFolders.MyMusic;
            using (FTDriveDbProvider db = new FTDriveDbProvider(drive))
            {
                int syncID = db.AddSyncID("PC-1", "DRIVE-1");
                db.AddIgnoredFolderFiles("/m/Rock", true, syncID, dataType, "{3}\\Rock");
                // Adding the same real path again updates the existing record instead of adding a
                // second one, which Assert.Single checks.
                db.AddIgnoredFolderFiles("/m/Rock", false, syncID, dataType, "{3}\\Rock");
                bool partners;
                Dictionary<string, FTIgnoredFolder> folders = db.GetIgnoredFileFolders("PC-1", "DRIVE-1", dataType, FileSyncFolders(), out partners);
                Assert.Single(folders);
                Assert.False(folders["/m/Rock"].IsIgnored);
            }
        }

        [Fact]
        public void KeepsCustomFoldersByType()
        {
            int other = (int)FTFileSyncFolders.FTSpecialFolders.Other;
            using (FTDriveDbProvider db = new FTDriveDbProvider(drive))
            {
                // Adding the same path with the same type succeeds twice. Adding it under a
                // different type fails and leaves the MySyncDocs list empty.
                Assert.True(db.AddCustomFolder("/srv/projects", other));
                Assert.True(db.AddCustomFolder("/srv/projects", other));
                Assert.False(db.AddCustomFolder("/srv/projects", (int)FTFileSyncFolders.FTSpecialFolders.MySyncDocs));
                Assert.Equal(new List<string> { "/srv/projects" }, db.GetCustomFolders(other));
                Assert.Empty(db.GetCustomFolders((int)FTFileSyncFolders.FTSpecialFolders.MySyncDocs));

                // RemoveCustomFolder takes only the path, not the type.
                db.RemoveCustomFolder("/srv/projects");
                Assert.Empty(db.GetCustomFolders(other));
            }
        }

        [Fact]
        public void KeepsIgnoredOutlookFoldersPerStorePair()
        {
            using (FTDriveDbProvider db = new FTDriveDbProvider(drive))
            {
                // AddStorePair returns the sync ID that GetSyncID later finds for the same PC
                // store and device store names.
                int syncID = db.AddStorePair("PCSTORE", "DEVSTORE", "");
                Assert.Equal(syncID, db.GetSyncID("PCSTORE", "DEVSTORE"));
                // Outlook folders are keyed by the first argument, with the folder path and the
                // ignored flag kept beside it.
                db.AddIgnoredFolder("0001", "\\\\Personal\\Inbox", false, syncID);
                db.AddIgnoredFolder("0002", "\\\\Personal\\Junk", true, syncID);

                bool partners;
                Dictionary<string, FTIgnoredFolder> folders = db.GetIgnoredFolders("PCSTORE", "DEVSTORE", out partners);
                Assert.False(folders["0001"].IsIgnored);
                Assert.True(folders["0002"].IsIgnored);

                // A pair with a single folder of its own keeps it rather than taking its partners' folders
                int otherSyncID = db.AddStorePair("PCSTORE", "OTHERSTORE", "");
                db.AddIgnoredFolder("0003", "\\\\Personal\\Drafts", true, otherSyncID);
                folders = db.GetIgnoredFolders("PCSTORE", "OTHERSTORE", out partners);
                Assert.Equal(new[] { "0003" }, folders.Keys);
                Assert.False(partners);
            }
        }
    }
}
