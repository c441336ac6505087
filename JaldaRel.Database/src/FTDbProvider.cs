/*
 * Keeps the sync metadata in a SQLite database through one shared connection,
 * `FTDbHelper.SQLConnection`, which each method opens on demand if it is not already open. Store
 * pairs per drive live in tblSync, and folder pairings under them live in tblFolders, with
 * per-folder data in tblItems. Devices live in tblDevices, and file-folder mappings in
 * tblFileFolders reach them by the device row's ID, with files in tblFiles. Most methods catch
 * every exception, log its message through `FTLog.Error`, and return a default (null, "", or -1),
 * so callers can't tell a missing row from a failed query. Only `GetComputerID` closes the
 * connection afterwards.
 */
using System;
using System.Text;
using System.Security.Cryptography;
using System.Net.Mail;

using System.Data;
using System.Data.Common;
using System.Data.SQLite;

using JaldaRel.Helpers;
using JaldaRel.Log;

namespace JaldaRel.Database
{
    /// <summary>
    /// Static data access for the sync tables; it has no state of its own and relies only on the
    /// connection held by FTDbHelper.
    /// </summary>
    public static class FTDbProvider
    {
        /// <summary>
        /// Given a folder entry ID from one store, returns the entry ID it is paired with in the
        /// other store for the same store pair and drive, or null when no pairing exists or the
        /// query fails.
        /// </summary>
        public static string GetPairFolderEntryID(string sourceEntryID, string rdoDefaultStoreID, string rdoSecondStoreID, string driveID, bool swapped)
        {
            // Stays null unless a matching row is read, so null means both "not paired" and
            // "error".
            string entryID = null;
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }
                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    cmd.Parameters.Add(new SQLiteParameter("@DefaultStoreID", rdoDefaultStoreID));
                    cmd.Parameters.Add(new SQLiteParameter("@SecondStoreID", rdoSecondStoreID));
                    cmd.Parameters.Add(new SQLiteParameter("@EntryID", sourceEntryID));
                    cmd.Parameters.Add(new SQLiteParameter("@DriveID", driveID));
                    // With swapped false the source is matched against EntryID1 and EntryID2 is
                    // returned; with swapped true the roles reverse, so the same stored row
                    // answers lookups from either side.
                    if (!swapped)
                    {
                        cmd.CommandText = "SELECT EntryID2 FROM tblFolders, tblSync WHERE tblSync.ID = SyncID AND PstID1 = @DefaultStoreID AND PstID2 = @SecondStoreID AND EntryID1 = @EntryID AND DriveID = @DriveID";
                    }
                    else
                    {
                        cmd.CommandText = "SELECT EntryID1 FROM tblFolders, tblSync WHERE tblSync.ID = SyncID AND PstID1 = @DefaultStoreID AND PstID2 = @SecondStoreID AND EntryID2 = @EntryID AND DriveID = @DriveID";
                    }
                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        // Only the first matching row is used if several pairings match.
                        if (reader.Read())
                        {
                            entryID = reader.GetString(0);                        
                        }
                        reader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
            // Reached on success and after a logged exception alike.
            return entryID;
        }

        /// <summary>
        /// Same as the full overload with syncID -1, which makes it look up or create the tblSync
        /// row for the store pair and drive.
        /// </summary>
        public static void AddFoldersMetadata(string entryID1, string entryID2, string rdoLeftStoreID, string rdoRightStoreID, string driveID, bool swap)
        {
            AddFoldersMetadata(entryID1, entryID2, rdoLeftStoreID, rdoRightStoreID, -1, driveID, swap);
        }

        /// <summary>
        /// Records that two folders are paired under a sync row and makes sure that sync row
        /// exists. A negative syncID means "find or create it from the store IDs and drive". An
        /// existing row for the same pair ends the call without writing anything.
        /// </summary>
        public static void AddFoldersMetadata(string entryID1, string entryID2, string rdoLeftStoreID, string rdoRightStoreID, long syncID, string driveID, bool swap)
        {
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }

                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    // Remains -1 unless a tblFolders row for this pair already exists; the value
                    // of -1 is then the signal to insert.
                    long id = -1;

                    cmd.Parameters.Add(new SQLiteParameter("@LeftStoreID", rdoLeftStoreID));
                    cmd.Parameters.Add(new SQLiteParameter("@RightStoreID", rdoRightStoreID));
                    cmd.Parameters.Add(new SQLiteParameter("@DriveID", driveID));
                    cmd.Parameters.Add(new SQLiteParameter("@EntryID1", entryID1));
                    cmd.Parameters.Add(new SQLiteParameter("@EntryID2", entryID2));

                    // Skipped when the caller supplies a sync ID, in which case the store IDs and
                    // drive are not used to find the sync row.
                    if (syncID < 0)
                    {
                        cmd.CommandText = "SELECT tblSync.ID FROM tblSync WHERE PstID1 = @LeftStoreID AND PstID2 = @RightStoreID AND DriveID = @DriveID";
                        using (SQLiteDataReader reader = cmd.ExecuteReader())
                        {
                            // Found case: the existing tblSync ID is taken, and the second lookup
                            // below is skipped because syncID is now non-negative.
                            if (reader.Read())
                            {
                                syncID = reader.GetInt64(0);
                                reader.Close();
                            }
                            else
                            {
                                reader.Close();
                                // The ID is passed as NULL and the counter and last column as 0
                                // and NULL; the new row's ID is not read back here, so syncID is
                                // still -1 afterwards.
                                cmd.CommandText = "REPLACE INTO tblSync VALUES (NULL, @LeftStoreID, @RightStoreID, @DriveID, 0, NULL)";
                                cmd.ExecuteNonQuery();
                            }
                        }
                        // Runs only on the path that just inserted a row: the same query is
                        // repeated to read the new tblSync ID. For example, with no row present
                        // the first select fails, the insert runs, and this select returns the
                        // fresh ID.
                        if (syncID < 0)
                        {
                            cmd.CommandText = "SELECT tblSync.ID FROM tblSync WHERE PstID1 = @LeftStoreID AND PstID2 = @RightStoreID AND DriveID = @DriveID";
                            using (SQLiteDataReader reader = cmd.ExecuteReader())
                            {
                                if (reader.Read())
                                {
                                    syncID = reader.GetInt64(0);
                                }
                                reader.Close();
                            }
                        }
                    }
                    // syncID is formatted into the SQL text as a number, while the entry IDs stay
                    // bound parameters.
                    cmd.CommandText = string.Format("SELECT tblFolders.ID FROM tblSync, tblFolders WHERE tblSync.ID = SyncID AND SyncID = {0} AND EntryID1 = @EntryID1 AND EntryID2 = @EntryID2", syncID);
                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            id = reader.GetInt64(0);                           
                        }
                        reader.Close();
                    }

                    // An existing pairing makes the call a no-op, so repeated calls do not add
                    // duplicate folder rows.
                    if (id >= 0)
                    {
                        return;
                    }
                    
                    // With swap set, the two entry IDs are written into each other's columns, so
                    // entryID1 is stored as EntryID2.
                    if (!swap)
                    {
                        cmd.CommandText = string.Format("REPLACE INTO tblFolders (ID, EntryID1, EntryID2, SyncID, Active) VALUES (NULL, @EntryID1, @EntryID2, {0}, 1)", syncID);
                    }
                    else
                    {
                        cmd.CommandText = string.Format("REPLACE INTO tblFolders (ID, EntryID1, EntryID2, SyncID, Active) VALUES (NULL, @EntryID2, @EntryID1, {0}, 1)", syncID);
                    }
                    cmd.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
        }

        /// <summary>
        /// Same as the full overload with syncID -1, so the sync row is found through the store IDs
        /// and the drive.
        /// </summary>
        public static void RemoveFolderMetadata(string entryID, string rdoDefaultStoreID, string rdoSecondStoreID, string driveID, bool swapped)
        {
            RemoveFolderMetadata(entryID, rdoDefaultStoreID, rdoSecondStoreID, -1, driveID, swapped);
        }

        /// <summary>
        /// Deletes one folder pairing, found by the entry ID on one side, together with every
        /// tblItems row recorded for that folder. When no pairing matches, nothing is deleted.
        /// </summary>
        public static void RemoveFolderMetadata(string entryID, string rdoDefaultStoreID, string rdoSecondStoreID, long syncID, string driveID, bool swapped)
        {
            try
            {
                long id = -1;
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }

                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    cmd.Parameters.Add(new SQLiteParameter("@DefaultStoreID", rdoDefaultStoreID));
                    cmd.Parameters.Add(new SQLiteParameter("@SecondStoreID", rdoSecondStoreID));
                    cmd.Parameters.Add(new SQLiteParameter("@EntryID", entryID));
                    cmd.Parameters.Add(new SQLiteParameter("@DriveID", driveID));
                    // Four query shapes come from two choices. swapped picks whether entryID is
                    // matched in EntryID2 or in EntryID1. A non-negative syncID replaces the
                    // store-pair filter with a direct SyncID filter, but the drive is still
                    // checked in both cases.
                    if (swapped)
                    {
                        if (syncID < 0)
                        {
                            cmd.CommandText = "SELECT tblFolders.ID, EntryID1 FROM tblFolders, tblSync WHERE tblSync.ID = SyncID AND PstID1 = @DefaultStoreID AND PstID2 = @SecondStoreID AND EntryID2 = @EntryID AND DriveID = @DriveID";
                        }
                        else
                        {
                            cmd.CommandText = string.Format("SELECT tblFolders.ID, EntryID1 FROM tblFolders, tblSync WHERE tblSync.ID = SyncID AND SyncID = {0} AND EntryID2 = @EntryID AND DriveID = @DriveID", syncID);
                        }
                    }
                    else
                    {
                        if (syncID < 0)
                        {
                            cmd.CommandText = "SELECT tblFolders.ID, EntryID2 FROM tblFolders, tblSync WHERE tblSync.ID = SyncID AND PstID1 = @DefaultStoreID AND PstID2 = @SecondStoreID AND EntryID1 = @EntryID AND DriveID = @DriveID";
                        }
                        else
                        {
                            cmd.CommandText = string.Format("SELECT tblFolders.ID, EntryID2 FROM tblFolders, tblSync WHERE tblSync.ID = SyncID AND SyncID = {0} AND EntryID1 = @EntryID AND DriveID = @DriveID", syncID);
                        }
                    }
                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        // Only the first matching row's ID is taken; the second column is read but
                        // not used by the deletes.
                        if (reader.Read())
                        {
                            id = reader.GetInt64(0);

                            string entryIDAux = reader.GetString(1);
                        }
                        else
                        {
                            // No pairing found: the method returns before the deletes, leaving
                            // both tables untouched.
                            reader.Close();
                            return;
                        }
                        reader.Close();
                    }

                    // The deletes use a second command on the same connection, after the reader
                    // has been closed.
                    using (SQLiteCommand cmdDelete = FTDbHelper.SQLConnection.CreateCommand())
                    {
                        cmdDelete.CommandText = string.Format("DELETE FROM tblFolders WHERE ID = {0}", id);
                        cmdDelete.ExecuteNonQuery();

                        // Removes the folder's item rows by FolderID, the same ID just deleted
                        // from tblFolders, so no item rows are left pointing at it.
                        cmdDelete.CommandText = string.Format("DELETE FROM tblItems WHERE FolderID = {0}", id);
                        cmdDelete.ExecuteNonQuery();
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
        }

        /// <summary>
        /// Returns the tblSync ID for an exact (PstID1, PstID2, DriveID) match, or -1 when none
        /// exists or the query fails. The store order matters, because swapping the two store IDs
        /// matches a different row.
        /// </summary>
        public static int GetSyncID(string storeID1, string storeID2, string driveID)
        {          
            int syncID = -1;
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }

                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    cmd.CommandText = "SELECT ID FROM tblSync WHERE PstID1 = @StoreID1 AND PstID2 = @StoreID2  AND DriveID = @DriveID";
                    cmd.Parameters.Add(new SQLiteParameter("@StoreID1", storeID1));
                    cmd.Parameters.Add(new SQLiteParameter("@StoreID2", storeID2));
                    cmd.Parameters.Add(new SQLiteParameter("@DriveID", driveID));

                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            // Read as a 32-bit integer, unlike AddFoldersMetadata, which reads the
                            // same column as 64-bit.
                            syncID = reader.GetInt32(0);
                        }
                        reader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
            return syncID;                
        }

        /// <summary>
        /// Reads the two stored hashes of a folder row by its ID; both out values are "" when the
        /// row is missing or the read fails.
        /// </summary>
        public static void GetFoldersHash(int folderID, out string hashLeft, out string hashRight)
        {
            string hash1 = "";
            string hash2 = "";
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }

                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    // The integer ID is written into the SQL text inside quotes rather than bound
                    // as a parameter.
                    cmd.CommandText = string.Format("SELECT Hash1, Hash2 FROM tblFolders WHERE ID = '{0}'", folderID);

                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            hash1 = reader.GetString(0);
                            hash2 = reader.GetString(1);
                        }
                        reader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
            // The out parameters are assigned after the try block, so they are set on every path,
            // including after a logged exception.
            hashLeft = hash1;
            hashRight = hash2;
        }

        /// <summary>
        /// Overwrites both hash columns of one folder row. If the ID does not exist, the update
        /// touches no rows and reports nothing.
        /// </summary>
        public static void UpdateFolderHash(int folderID, string hashLeft, string hashRight)
        {
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }

                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    // The folder ID goes into the SQL text, while the hash strings are bound as
                    // parameters.
                    cmd.CommandText = string.Format("UPDATE tblFolders SET Hash1 = @Hash1, Hash2 = @Hash2 WHERE ID = {0}"
                        , folderID);
                    cmd.Parameters.Add(new SQLiteParameter("@Hash1", hashLeft));
                    cmd.Parameters.Add(new SQLiteParameter("@Hash2", hashRight));

                    cmd.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);                
            }
        }
        
        /// <summary>
        /// Stamps the device row whose SyncID column holds driveID with the last sync time and the
        /// sync direction value.
        /// </summary>
        public static void UpdateLastSyncTime(int syncDirection, string driveID, DateTime time)
        {
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }

                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    // The time is stored as `DateTime.ToFileTime()`, a 64-bit count of
                    // 100-nanosecond intervals since 1601 UTC. Any reader of LastSyncTime must
                    // convert it back with `DateTime.FromFileTime`.
                    cmd.CommandText = string.Format("UPDATE tblDevices SET LastSyncTime = {0}, SyncType = {1} WHERE SyncID = @DriveID"
                        , time.ToFileTime(), syncDirection);                        
                    cmd.Parameters.Add(new SQLiteParameter("@DriveID", driveID));

                    cmd.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
        }

        /// <summary>
        /// Same stamp as the device overload, but applied to the tblSync row for the exact store
        /// pair and drive.
        /// </summary>
        public static void UpdateLastSyncTime(int syncDirection, string storeID1, string storeID2, string driveID, DateTime time)
        {
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }

                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    // Uses the same file-time encoding and SyncType meaning as the device
                    // overload, so both tables store these values in one format.
                    cmd.CommandText = string.Format("UPDATE tblSync SET LastSyncTime = {0}, SyncType = {1} WHERE PstID1 = @StoreID1 AND PstID2 = @StoreID2 AND DriveID = @DriveID"
                        , time.ToFileTime(), syncDirection);                        
                    cmd.Parameters.Add(new SQLiteParameter("@StoreID1", storeID1));
                    cmd.Parameters.Add(new SQLiteParameter("@StoreID2", storeID2));
                    cmd.Parameters.Add(new SQLiteParameter("@DriveID", driveID));
                    
                    cmd.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
        }
        
        /// <summary>
        /// Converts a column value to text: DBNull becomes "". A null reference also ends as "",
        /// because `ToString` then throws and the catch returns empty.
        /// </summary>
        public static string GetString(object value)
        {
            try
            {
                // DBNull is how a SQL NULL comes back from `reader.GetValue`, so NULL columns read
                // as "" in every caller.
                if (value != System.DBNull.Value)
                {
                    return value.ToString();
                }
                return string.Empty;
            }
            catch (Exception)
            {
                return string.Empty;                
            }
        }

        /// <summary>
        /// Returns the tblFileFolders ID for a virtual folder name on a drive, or -1. With addNew
        /// set, it first inserts the mapping when it is missing. realFolderName is used only for
        /// that insert, never for the lookup.
        /// </summary>
        public static int GetFileFolderID(string virtualFolderName, string realFolderName, string driveID, bool addNew = false)
        {
            int fileFolderID = -1;
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }                

                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    // The drive is resolved through tblDevices, where SyncID holds the drive ID.
                    // If that device row is missing, the subquery yields NULL and nothing matches,
                    // so AddDeviceInfo must have run for the drive first.
                    cmd.CommandText = "SELECT ID FROM tblFileFolders WHERE VirtualFolderName = ? AND SyncID = (SELECT ID FROM tblDevices WHERE SyncID = ?)";
                    // Positional "?" placeholders are filled in the order the parameters are
                    // added, so the folder name must be added before the drive ID; the names given
                    // here play no part in matching.
                    SQLiteParameter virtualFolderNameParameter = cmd.Parameters.Add("FolderPath", DbType.String);
                    virtualFolderNameParameter.Value = virtualFolderName;
                    SQLiteParameter driveIDParameter = cmd.Parameters.Add("DriveID", DbType.String);
                    driveIDParameter.Value = driveID;
                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            fileFolderID = reader.GetInt32(0);
                        }
                        reader.Close();
                    }
                } 

                // Inserts only when asked to and when the lookup found nothing, so calling with
                // addNew set on an existing mapping leaves it unchanged.
                if (addNew && (fileFolderID < 0))
                {
                    using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                    {
                        // Parameter order must match the three placeholders: virtual name, real
                        // name, then drive ID for the device subquery.
                        cmd.CommandText = "INSERT INTO tblFileFolders (VirtualFolderName, RealFolderName, SyncID) VALUES(?, ?, (SELECT ID FROM tblDevices WHERE SyncID = ?))";
                        SQLiteParameter virtualFolderNameParameter = cmd.Parameters.Add("VirtualFolderPath", DbType.String);
                        virtualFolderNameParameter.Value = virtualFolderName;
                        SQLiteParameter realFolderNameParameter = cmd.Parameters.Add("RealFolderPath", DbType.String);
                        realFolderNameParameter.Value = realFolderName;
                        SQLiteParameter driveIDParameter = cmd.Parameters.Add("DriveID", DbType.String);
                        driveIDParameter.Value = driveID;

                        cmd.ExecuteNonQuery();
                    }

                    // The new row's ID is not read back from the insert, so the lookup is repeated
                    // with addNew off, which also rules out a loop.
                    fileFolderID = GetFileFolderID(virtualFolderName, realFolderName, driveID, false);

                    // Still -1 after the insert, for example when the device row is missing; the
                    // thrown exception is caught just below, logged, and -1 is returned.
                    if (fileFolderID < 0)
                    {
                        throw new Exception("Unabel to add Folders metadata");
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }

            return fileFolderID;
        }

        /// <summary>
        /// Ensures a file-folder mapping exists by calling GetFileFolderID with addNew set and
        /// discarding the ID.
        /// </summary>
        public static void AddFileFoldersMetadata(string virtualFolderName, string realFolderName, string driveID)
        {
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }               
                
                // Its own errors are logged inside GetFileFolderID, so this catch sees little
                // beyond a failed open.
                GetFileFolderID(virtualFolderName, realFolderName, driveID, true);                
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);                
            }
        }

        /// <summary>
        /// Maps a virtual folder name on a drive to its stored real folder name; returns "" when
        /// there is no mapping, when the stored value is NULL, or on error.
        /// </summary>
        public static string GetFileFoldersRealPath(string virtualFolderName, string driveID)
        {
            string realFolderName = "";
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }
                
                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    // Looks up through the same device subquery as GetFileFolderID, so an
                    // unregistered drive yields "".
                    cmd.CommandText = "SELECT RealFolderName FROM tblFileFolders WHERE VirtualFolderName = ? AND SyncID = (SELECT ID FROM tblDevices WHERE SyncID = ?)";
                    SQLiteParameter virtualFolderNameParameter = cmd.Parameters.Add("FolderPath", DbType.String);
                    virtualFolderNameParameter.Value = virtualFolderName;
                    SQLiteParameter driveIDParameter = cmd.Parameters.Add("DriveID", DbType.String);
                    driveIDParameter.Value = driveID;
                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            realFolderName = GetString(reader.GetValue(0));
                        }
                        reader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
            return realFolderName;
        }

        /// <summary>
        /// Reverse of GetFileFoldersRealPath: maps a real folder name on a drive to its virtual
        /// name, or "" when nothing is stored. If several mappings share the real name, the first
        /// row read wins.
        /// </summary>
        public static string GetFileFoldersVirtualPath(string realFolderName, string driveID)
        {
            string virtualFolderName = "";
            try
            {
                // A null connection is turned into an explicit exception whose message is what
                // gets logged.
                if (FTDbHelper.SQLConnection == null)
                {                    
                    throw new Exception("SQLConnection is null.");
                }

                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }

                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    // Matches on RealFolderName instead of VirtualFolderName, while the drive
                    // resolution is unchanged.
                    cmd.CommandText = "SELECT VirtualFolderName FROM tblFileFolders WHERE RealFolderName = ? AND SyncID = (SELECT ID FROM tblDevices WHERE SyncID = ?)";
                    SQLiteParameter realFolderNameParameter = cmd.Parameters.Add("FolderPath", DbType.String);
                    realFolderNameParameter.Value = realFolderName;
                    SQLiteParameter driveIDParameter = cmd.Parameters.Add("DriveID", DbType.String);
                    driveIDParameter.Value = driveID;
                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            virtualFolderName = GetString(reader.GetValue(0));
                        }
                        reader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
            return virtualFolderName;
        }

        /// <summary>
        /// Deletes a file-folder mapping and all its file rows. A folder that is not found leaves
        /// the tables untouched; realFolderName does not take part in finding the row.
        /// </summary>
        public static void RemoveFileFolderMetadata(string virtualFolderName, string realFolderName, string driveID)
        {
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }

                // Lookup only (addNew false), so removing a folder never creates it.
                int fileFolderID = GetFileFolderID(virtualFolderName, realFolderName, driveID, false);
                if (fileFolderID < 0)
                {
                    return;
                }

                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    // The mapping row is deleted before its files, and both deletes use the
                    // resolved numeric ID.
                    cmd.CommandText = string.Format("DELETE FROM tblFileFolders WHERE ID = {0}", fileFolderID);
                    cmd.ExecuteNonQuery();

                    // Clears every tblFiles row in that folder so no file rows are left pointing
                    // at the deleted folder ID.
                    cmd.CommandText = string.Format("DELETE FROM tblFiles WHERE FolderID = {0}", fileFolderID);
                    cmd.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
        }

        /// <summary>
        /// Records a file's two modification times under a folder, creating the folder mapping if
        /// needed. A row already named fileNameOld or fileNameNew is renamed and updated; otherwise
        /// a new row is inserted under fileNameNew.
        /// </summary>
        public static void AddFilesMetadata(string fileNameNew, string fileNameOld, long time1, long time2, string virtualFolderName, string realFolderName, string driveID)
        {
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }
                
                // addNew is true here, so the folder mapping is created on demand; -1 means even
                // that failed, which was already logged.
                int fileFolderID = GetFileFolderID(virtualFolderName, realFolderName, driveID, true);
                if (fileFolderID < 0)
                {
                    return;
                }

                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    // Matching either name makes a rename idempotent. For example, moving a.txt to
                    // b.txt finds the a.txt row the first time and the already renamed b.txt row
                    // on a repeat call.
                    cmd.CommandText = string.Format("SELECT ID FROM tblFiles WHERE (FileName = ? OR FileName = ?) AND FolderID = {0}", fileFolderID);
                    SQLiteParameter oldFileName = cmd.Parameters.Add("FileNameOld", DbType.String);
                    oldFileName.Value = fileNameOld;
                    SQLiteParameter newFileName = cmd.Parameters.Add("FileNameNew", DbType.String);
                    newFileName.Value = fileNameNew;
                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        // The reader is closed before UpdateFilesMetadata runs its own command on
                        // the shared connection.
                        if (reader.Read())
                        {
                            reader.Close();
                            UpdateFilesMetadata(fileNameNew, fileNameOld, time1, time2, fileFolderID);
                        }
                        else
                        {
                            // Parameters are cleared so that only the single file-name parameter
                            // fills the insert's one placeholder.
                            reader.Close();
                            cmd.Parameters.Clear();
                            // The times and folder ID are formatted into the SQL text as numbers;
                            // only the file name is bound.
                            cmd.CommandText = string.Format("INSERT INTO tblFiles (FileName, LastModificationTime1, LastModificationTime2, FolderID) VALUES (?, {0}, {1}, {2})", time1, time2, fileFolderID);
                            SQLiteParameter fileName = cmd.Parameters.Add("FileName", DbType.String);
                            fileName.Value = fileNameNew;
                            cmd.ExecuteNonQuery();
                        }
                    }
                }                
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
        }

        /// <summary>
        /// Deletes the file row with this exact name from the resolved folder; a missing folder or
        /// file leaves everything unchanged.
        /// </summary>
        public static void RemoveFilesMetadata(string fileName, string virtualFolderName, string realFolderName, string driveID)
        {
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }

                // Lookup only, so the folder mapping is never created here.
                int fileFolderID = GetFileFolderID(virtualFolderName, realFolderName, driveID, false);
                if (fileFolderID < 0)
                {
                    return;
                }

                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    // Checks for the row first so the delete runs only when a match exists.
                    cmd.CommandText = string.Format("SELECT ID FROM tblFiles WHERE FileName = ? AND FolderID = {0}", fileFolderID);
                    SQLiteParameter fileNameRemove = cmd.Parameters.Add("FileName", DbType.String);
                    fileNameRemove.Value = fileName;
                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        // The reader is closed before the delete reuses the same command object.
                        if (reader.Read())
                        {
                            reader.Close();
                            cmd.CommandText = string.Format("DELETE FROM tblFiles WHERE FileName = ? AND FolderID = {0}", fileFolderID);
                            SQLiteParameter fileNameRemove1 = cmd.Parameters.Add("FileName", DbType.String);
                            fileNameRemove1.Value = fileName;
                            cmd.ExecuteNonQuery();
                        }
                        else
                        {
                            reader.Close();
                        }
                    }
                } 
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
        }
        
        /// <summary>
        /// Renames a virtual folder on a drive and sets its real folder name in one update. Its
        /// file rows stay attached, because they reference the unchanged ID.
        /// </summary>
        public static void UpdateFileFoldersMetadata(string folderNameNew, string folderNameOld, string realFolderName, string driveID)
        {
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }               
                
                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    // Four placeholders are filled in Add order: new virtual name, real name, old
                    // virtual name, drive ID. Reordering the Add calls would write the values into
                    // the wrong columns.
                    cmd.CommandText = "UPDATE tblFileFolders SET VirtualFolderName = ?, RealFolderName = ? WHERE VirtualFolderName = ? AND SyncID = (SELECT ID FROM tblDevices WHERE SyncID = ?)";
                    
                    SQLiteParameter newFolderName = cmd.Parameters.Add("FolderNameNew", DbType.String);
                    newFolderName.Value = folderNameNew;
                    SQLiteParameter newRealFolderName = cmd.Parameters.Add("RealFolderName", DbType.String);
                    newRealFolderName.Value = realFolderName;
                    SQLiteParameter oldFolderName = cmd.Parameters.Add("FolderNameOld", DbType.String);
                    oldFolderName.Value = folderNameOld;
                    SQLiteParameter driveIDParameter = cmd.Parameters.Add("DriveID", DbType.String);
                    driveIDParameter.Value = driveID;
                    cmd.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
        }

        /// <summary>
        /// Renames a file row and sets both modification times. It is called only from
        /// AddFilesMetadata, after that method has confirmed a row with either name exists.
        /// </summary>
        private static void UpdateFilesMetadata(string fileNameNew, string fileNameOld, long time1, long time2, long folderID)
        {
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }
                
                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    // The first placeholder is the new name being set; the next two are the names
                    // to match. Times and folder ID are formatted into the text.
                    cmd.CommandText = string.Format("UPDATE tblFiles SET FileName = ?, LastModificationTime1 = {0}, LastModificationTime2 = {1} WHERE (FileName = ? OR FileName = ?) AND FolderID = {2}", time1, time2, folderID);
                    SQLiteParameter newFileName = cmd.Parameters.Add("FileNameNew", DbType.String);
                    newFileName.Value = fileNameNew;
                    // The first WHERE placeholder also receives the new name. A row that already
                    // carries it is therefore updated in place, while a row with the old name is
                    // renamed.
                    SQLiteParameter newFileName1 = cmd.Parameters.Add("FileNameNew1", DbType.String);
                    newFileName1.Value = newFileName.Value;
                    SQLiteParameter oldFileName = cmd.Parameters.Add("FileNameOld", DbType.String);
                    oldFileName.Value = fileNameOld;
                    cmd.ExecuteNonQuery();
                }             
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
        }

        /// <summary>
        /// Registers a device for a drive ID unless a row for it already exists. There is no
        /// try/catch, so open or query errors reach the caller instead of being logged.
        /// </summary>
        public static void AddDeviceInfo(string deviceName, string deviceLetter, string driveID)
        {
            // The connection is opened here and left open, like in the other methods.
            if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
            {
                FTDbHelper.SQLConnection.Open();
            }

            using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
            {
                // tblDevices.SyncID holds the drive ID. The file-folder methods resolve drives
                // through this column, and the device overload of UpdateLastSyncTime updates
                // through it.
                cmd.CommandText = "SELECT ID FROM tblDevices WHERE SyncID = @DriveID";
                cmd.Parameters.Add(new SQLiteParameter("@DriveID", driveID));
                using (SQLiteDataReader reader = cmd.ExecuteReader())
                {
                    if (reader.Read())
                    {
                        reader.Close();
                    }
                    else
                    {
                        // The @DriveID parameter added for the select is reused by the insert, so
                        // only the name and letter parameters are added.
                        reader.Close();
                        cmd.CommandText = "INSERT INTO tblDevices(ID, DeviceName, DeviceLetter, SyncID, LastSyncTime) VALUES(NULL, @DeviceName, @DeviceLetter , @DriveID, NULL)";
                        cmd.Parameters.Add(new SQLiteParameter("@DeviceName", deviceName));
                        cmd.Parameters.Add(new SQLiteParameter("@DeviceLetter", deviceLetter));

                        cmd.ExecuteNonQuery();
                    }
                }
            }
        }

        /// <summary>
        /// Returns the password stored for a file path, or "" when no row exists, the column is
        /// NULL, or the query fails.
        /// </summary>
        public static string GetPassword(string filePath)
        {
            string password = "";
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }

                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    cmd.CommandText = "SELECT Password from tblStores WHERE FilePath = @FilePath";
                    cmd.Parameters.Add(new SQLiteParameter("@FilePath", filePath));
                    
                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        if (reader.Read())
                        {                           
                            // GetString turns a NULL column into "", matching the not-found
                            // result.
                            password = GetString(reader.GetValue(0));
                        }
                        reader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);               
            }
            return password;
        }

        /// <summary>
        /// Inserts or updates the password for a file path, and does nothing when the stored value
        /// already equals the new one.
        /// </summary>
        public static void SetPassword(string filePath, string password)
        {
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }

                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    cmd.CommandText = "SELECT Password from tblStores WHERE FilePath = @FilePath";
                    cmd.Parameters.Add(new SQLiteParameter("@FilePath", filePath));
                    // Both parameters are added before the select, so whichever write follows can
                    // run on the same command without adding more.
                    cmd.Parameters.Add(new SQLiteParameter("@Password", password));

                    string queryString = "";
                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        // An existing row is compared after NULL is turned into "". Storing ""
                        // over a NULL password therefore counts as unchanged and writes nothing.
                        if (reader.Read())
                        {                            
                            string passwordAux = GetString(reader.GetValue(0));
                            // Leaving queryString empty when the values are equal is what skips
                            // the write below.
                            if (passwordAux != password)
                            {
                                queryString = "UPDATE tblStores SET Password = @Password WHERE FilePath = @FilePath";
                            }
                        }
                        else
                        {
                            // No row for this path: a new one is created with the given password.
                            queryString = "INSERT INTO tblStores (FilePath, Password) VALUES(@FilePath, @Password)";
                        }
                        reader.Close();
                    }
                    if (!String.IsNullOrEmpty(queryString))
                    {                        
                        cmd.CommandText = queryString;
                        cmd.ExecuteNonQuery();
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);                
            }
        }
        
        /// <summary>
        /// Returns the ID recorded for a computer name, creating and storing a new lowercase GUID
        /// string the first time a name is seen. It also closes the shared connection before
        /// returning.
        /// </summary>
        public static string GetComputerID(string computerName)
        {
            string computerID = "";
            try
            {
                if (FTDbHelper.SQLConnection.State != ConnectionState.Open)
                {
                    FTDbHelper.SQLConnection.Open();
                }

                using (SQLiteCommand cmd = FTDbHelper.SQLConnection.CreateCommand())
                {
                    cmd.CommandText = "SELECT ComputerID FROM tblComputers WHERE ComputerName = @ComputerName";
                    cmd.Parameters.Add(new SQLiteParameter("@ComputerName", computerName));
                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            computerID = GetString(reader.GetValue(0));
                        }
                        reader.Close();
                    }
                    // An empty result means either no row or a stored NULL or empty ID; both lead
                    // to a new ID being generated and inserted.
                    if (string.IsNullOrEmpty(computerID))
                    {                        
                        // For example, a new name receives an ID such as a random 36-character
                        // lowercase GUID in the "8-4-4-4-12" hex layout.
                        computerID = System.Guid.NewGuid().ToString().ToLower();
                        cmd.CommandText = "INSERT INTO tblComputers (ID, ComputerName, ComputerID) VALUES(NULL, @ComputerName, @ComputerID)";
                        cmd.Parameters.Add(new SQLiteParameter("@ComputerID", computerID));
                        cmd.ExecuteNonQuery();
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            } 
            finally
            {
                // Unlike every other method here, this one closes the shared connection; any error
                // from closing is ignored so the ID is still returned.
                try
                {
                    if (FTDbHelper.SQLConnection.State == ConnectionState.Open)
                    {
                        FTDbHelper.SQLConnection.Close();
                    }
                }
                catch
                { }
            }
            return computerID;
        }
    }
}
