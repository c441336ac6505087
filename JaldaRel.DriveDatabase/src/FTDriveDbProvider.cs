/*
 * Keeps a per-drive SQLite database of sync pairings and ignore settings, and reads and writes it
 * through one lazily built connection. The Connection getter builds the connect string from the
 * path derived from Drive, and creates the schema when the file does not exist yet. The query
 * methods then open that shared connection when it is closed and leave it open. Pairings live in
 * tblSync (store ID pairs) and tblSyncFiles (PC/device ID pairs), and their row IDs are the SyncID
 * values that the ignore tables point to. When a pairing has no ignore rows of its own, the read
 * methods fall back to rows stored for all pairings. Most methods log errors and return a default
 * instead of throwing; FTSettingNotInDB is the exception type passed back to callers.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using System.Data.SQLite;
using System.IO;

using JaldaRel.Log;
using JaldaRel.FileSyncCommon;

namespace JaldaRel.DriveDatabase
{
    /// <summary>
    /// Owns one SQLiteConnection and at most one stored SQLiteTransaction for the database on a
    /// single drive. Dispose closes and disposes the connection only while the database file
    /// exists.
    /// </summary>
    public class FTDriveDbProvider : IDisposable
    {
        #region members

        /// <summary>
        /// Null until Connection is first read, or until null is assigned through the setter; the
        /// getter then builds a new one.
        /// </summary>
        SQLiteConnection connection;
        public SQLiteConnection Connection
        {
            // Builds the connection on first use, and creates the schema when the database file is
            // absent. Later reads return the same instance until the setter replaces it.
            get
            {
                if (connection == null)
                {
                    string connectString;
                    // databasePassword starts as an empty string, so unless it changes the connect
                    // string holds only the data source, e.g. "Data Source=<DatabasePath>;".
                    if (String.IsNullOrEmpty(this.databasePassword))
                    {
                        connectString = String.Format("Data Source={0};", DatabasePath);
                    }
                    else
                    {
                        connectString = String.Format("Data Source={0};Password={1};", DatabasePath, databasePassword);
                    }

                    // The field has to be assigned before CreateDatabase runs, because
                    // CreateDatabase reads Connection again; with the field still null, that read
                    // would build a second connection and call CreateDatabase again.
                    connection = new SQLiteConnection(connectString);

                    // This check must come before anything opens the connection, since opening a
                    // SQLite connection creates an empty file at the path, and the schema step
                    // would then be skipped.
                    if (!System.IO.File.Exists(DatabasePath))
                    {
                        CreateDatabase();
                    }
                }

                return connection;
            }
            set
            {
                // Replaces the instance without closing the previous one; the caller stays
                // responsible for the connection it swaps out.
                connection = value;
            }
        }

        SQLiteTransaction transaction;
        /// <summary>
        /// Set by BeginTransaction; CommitTransaction and RollbackTransaction act on it, and
        /// Dispose disposes it.
        /// </summary>
        public SQLiteTransaction Transaction
        {
            get
            {
                return transaction;
            }
            set
            {
                this.transaction = value;
            }
        }

        string drive;
        /// <summary>
        /// Root of the drive that holds the database. DatabasePath builds on it, and so does the
        /// drive-side path mapping in GetPartnersIgnoredFileFolders.
        /// </summary>
        public string Drive
        {
            get
            {
                return this.drive;
            }
            set
            {
                this.drive = value;
            }
        }

        string databasePath;
        /// <summary>
        /// Rebuilt from Drive on every read and written back to the field, so a value given through
        /// the setter is replaced the next time the path is read.
        /// </summary>
        public string DatabasePath
        {
            get
            {
                // The trailing backslash is needed because Path.Combine("E:", "x") gives the
                // drive-relative "E:x"; with "E:\" the result is "E:\x". Drive "E:" thus yields
                // "E:\" followed by the two fixed folders and the .db file name.
                String path = Drive + @"\";

                path = System.IO.Path.Combine(path, "Plug2Sync");
                path = System.IO.Path.Combine(path, "Data");
                path = System.IO.Path.Combine(path, "Plug2Sync.db");

                databasePath = path;

                return databasePath;
            }
            set
            {
                databasePath = value;
            }
        }

        /// <summary>
        /// An empty password keeps the Password clause out of the connect string that the
        /// Connection getter builds.
        /// </summary>
        string databasePassword = "";

        #endregion

        /// <summary>
        /// Stores only the drive root. No connection is built and no file is touched until
        /// Connection is first read.
        /// </summary>
        public FTDriveDbProvider(string drive)
        {
            this.drive = drive;
        }

        #region Tansaction

        /// <summary>
        /// Opens the shared connection if needed, then starts a transaction on it and stores it. A
        /// second call overwrites the stored reference, so Commit and Rollback then act only on the
        /// newest transaction.
        /// </summary>
        public SQLiteTransaction BeginTransaction()
        {
            if (this.Connection != null)
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }
            }

            this.Transaction = this.Connection.BeginTransaction();

            return this.Transaction;
        }

        /// <summary>
        /// Does nothing when no transaction was begun. The reference is kept after commit, so
        /// Dispose will still dispose it.
        /// </summary>
        public void CommitTransaction()
        {
            if (this.Transaction != null)
            {
                this.Transaction.Commit();
            }
        }

        /// <summary>
        /// Does nothing when no transaction was begun; the reference stays stored, as after a
        /// commit.
        /// </summary>
        public void RollbackTransaction()
        {
            if (this.Transaction != null)
            {
                this.Transaction.Rollback();
            }
        }

        #endregion

        #region DbMaintain

        /// <summary>
        /// Creates the Data folder, opens the connection and runs every CREATE statement inside one
        /// transaction. Because each statement uses IF NOT EXISTS, running it again on an existing
        /// database leaves the tables and rows in place. On failure it rolls back, deletes the file
        /// through DropDatabase and rethrows; in every case it closes the connection at the end.
        /// When the Connection getter calls it, reading Connection here returns the connection that
        /// getter has just assigned.
        /// </summary>
        public void CreateDatabase()
        {
            try
            {

                // The folder holding the .db file; Directory.CreateDirectory also creates any
                // missing parent folders along the way.
                string path = Path.GetDirectoryName(this.DatabasePath);

                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }

                if (this.Connection != null)
                {
                    if (this.Connection.State != ConnectionState.Open)
                    {
                        this.Connection.Open();
                    }
                }

                // All tables and indexes are created in one transaction, so a failure partway
                // leaves none of this batch committed.
                using (SQLiteTransaction transaction = this.Connection.BeginTransaction())
                {
                    try
                    {
                        using (SQLiteCommand command = this.Connection.CreateCommand())
                        {
                            // One row per store pair. Its ID is the SyncID used by the
                            // EntryID-keyed ignore table, and StoreID_PC plus StoreID_Device is
                            // how the get methods find it.
                            command.CommandText = "CREATE TABLE IF NOT EXISTS \"tblSync\" (\"ID\" INTEGER PRIMARY KEY AUTOINCREMENT,\"StoreID_PC\" TEXT DEFAULT \"\",\"StoreID_Device\" TEXT DEFAULT \"\",\"PC_ID\" INTEGER);";
                            command.ExecuteNonQuery();

                            // The unique index rejects a second row for the same store pair;
                            // AddStorePair selects before inserting so that it does not hit this
                            // constraint.
                            command.CommandText = "CREATE UNIQUE INDEX IF NOT EXISTS \"tblSync_index\" on tblSync (StoreID_PC, StoreID_Device);";
                            command.ExecuteNonQuery();

                            // One row per PC/device pair for file sync. Its ID is the SyncID
                            // referenced by tblIgnoredFileFolders; Dev_ID has integer affinity,
                            // while the methods below pass it as a string.
                            command.CommandText = "CREATE TABLE IF NOT EXISTS \"tblSyncFiles\" (\"ID\" INTEGER PRIMARY KEY AUTOINCREMENT,\"PC_ID\" TEXT DEFAULT \"\",\"Dev_ID\" INTEGER);";
                            command.ExecuteNonQuery();

                            // Unique per PC/device pair, which AddSyncID relies on when it reads
                            // the ID back after inserting.
                            command.CommandText = "CREATE UNIQUE INDEX IF NOT EXISTS \"tblSyncFiles_index\" on tblSyncFiles (PC_ID, Dev_ID);";
                            command.ExecuteNonQuery();

                            // Ignore flags for folders identified by EntryID, one per EntryID and
                            // SyncID by the index below. FolderPath is written only on insert.
                            command.CommandText = "CREATE TABLE IF NOT EXISTS \"tblIgnoredOutlookFolders\" (\"ID\" INTEGER PRIMARY KEY AUTOINCREMENT,\"FolderPath\" TEXT DEFAULT \"\",\"EntryID\" TEXT DEFAULT \"\",\"IsIgnored\" INTEGER DEFAULT 0,\"SyncID\" INTEGER);";
                            command.ExecuteNonQuery();

                            command.CommandText = "CREATE UNIQUE INDEX IF NOT EXISTS \"tblIgnoredOutlookFolders_index\" on tblIgnoredOutlookFolders (EntryID, SyncID);";
                            command.ExecuteNonQuery();

                            // Ignore flags for file-system folders per pairing and data type.
                            // VirtualPath is what the partner fallback maps back to real paths.
                            command.CommandText = "CREATE TABLE IF NOT EXISTS \"tblIgnoredFileFolders\" (\"ID\" INTEGER PRIMARY KEY AUTOINCREMENT,\"FolderPath\" TEXT DEFAULT \"\",\"VirtualPath\" TEXT DEFAULT \"\",\"IsIgnored\" INTEGER DEFAULT 0,\"DataType\" INTEGER NOT NULL,\"SyncID\" INTEGER);";
                            command.ExecuteNonQuery();

                            // Unique on FolderPath, SyncID and DataType, which is the same key
                            // AddIgnoredFolderFiles looks up before choosing between insert and
                            // update.
                            command.CommandText = "CREATE UNIQUE INDEX IF NOT EXISTS \"tblIgnoredFileFolders_index1\" ON tblIgnoredFileFolders (FolderPath, SyncID, DataType);";
                            command.ExecuteNonQuery();

                            // One ignore flag per DataType and SyncID, written by
                            // SetIgnoredDataType and read by GetIgnoredDataType.
                            command.CommandText = "CREATE TABLE IF NOT EXISTS \"tblIgnoredDataTypes\" (\"ID\" INTEGER PRIMARY KEY AUTOINCREMENT, \"DataType\" INTEGER NOT NULL, \"IsIgnored\" INTEGER DEFAULT 0,\"SyncID\" INTEGER);";
                            command.ExecuteNonQuery();

                            command.CommandText = "CREATE INDEX IF NOT EXISTS \"tblIgnoredDataTypes_index\" on tblIgnoredFileFolders (DataType, SyncID);";
                            command.ExecuteNonQuery();

                            // Custom folders with a DirType. The index is not unique;
                            // AddCustomFolder checks for an existing FolderPath before it inserts.
                            command.CommandText = "CREATE TABLE IF NOT EXISTS \"tblCustomFolders\" (\"ID\" INTEGER PRIMARY KEY AUTOINCREMENT,\"FolderPath\" TEXT DEFAULT \"\", \"DirType\" INTEGER);";
                            command.ExecuteNonQuery();

                            command.CommandText = "CREATE INDEX IF NOT EXISTS \"tblCustomFolders_index\" on tblCustomFolders (FolderPath);";
                            command.ExecuteNonQuery();

                            // DATA_TYPE/VALUE integer pairs; both columns are NOT NULL, so an
                            // insert has to supply both.
                            command.CommandText = "CREATE TABLE IF NOT EXISTS \"tblSyncSetting\" (\"ID\" INTEGER PRIMARY KEY AUTOINCREMENT,\"DATA_TYPE\" INTEGER NOT NULL,\"VALUE\" INTEGER NOT NULL);";
                            command.ExecuteNonQuery();

                            command.CommandText = "CREATE INDEX IF NOT EXISTS \"tblSyncSetting_index\" on tblSyncSetting (DATA_TYPE);";
                            command.ExecuteNonQuery();
                        }

                        // Only reached when every statement above succeeded.
                        transaction.Commit();
                    }
                    catch
                    {
                        // After the rollback, DropDatabase closes the connection and deletes the
                        // file. The next read of Connection finds no file on disk, so schema
                        // creation is attempted again.
                        transaction.Rollback();
                        DropDatabase("");
                        throw;
                    }
                }
            }
            catch (Exception)
            {
                throw;
            }
            finally
            {
                // Leaves the connection closed after schema work; the other methods reopen it on
                // demand. Close errors are swallowed so they cannot replace an exception already
                // being thrown.
                try
                {
                    if (this.Connection != null)
                    {
                        if (this.Connection.State == ConnectionState.Open)
                        {
                            this.Connection.Close();
                        }
                    }
                }
                catch
                {
                }
            }
        }

        /// <summary>
        /// Closes the connection and then deletes the file at DatabasePath; when no file exists it
        /// does nothing. The path always comes from Drive, whatever string is passed in.
        /// </summary>
        public void DropDatabase(string drivePath)
        {
            try
            {
                if (File.Exists(DatabasePath))
                {
                    // The connection is closed first because Windows refuses to delete a file that
                    // an open handle still holds. A failed close is ignored and the delete is
                    // still tried.
                    if (this.Connection.State != ConnectionState.Closed)
                    {
                        try
                        {
                            this.Connection.Close();
                        }
                        catch
                        {
                        }
                    }

                    // The connection object stays in the field after the delete; only the file on
                    // disk is removed.
                    File.Delete(DatabasePath);
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        #endregion

        #region get methods

        /// <summary>
        /// Maps EntryID to FTIgnoredFolder for one store pair, joining the ignore rows to tblSync
        /// through SyncID. When the pair has no rows, it returns the rows of all pairings instead
        /// and reports that through partnersFolders. Errors are logged, and the dictionary built up
        /// to that point is returned.
        /// </summary>
        public Dictionary<string, FTIgnoredFolder> GetIgnoredFolders(string storeID_PC, string storeID_Device, out bool partnersFolders)
        {
            partnersFolders = false;
            Dictionary<string, FTIgnoredFolder> folders = new Dictionary<string, FTIgnoredFolder>();

            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    // Store IDs are bound as parameters; the join limits rows to the single
                    // tblSync row for this pair.
                    command.CommandText = "SELECT EntryID, IsIgnored FROM tblIgnoredOutlookFolders, tblSync WHERE SyncID = tblSync.ID AND StoreID_PC = @storeID_PC AND StoreID_Device = @storeID_Device";
                    command.Parameters.AddWithValue("@storeID_PC", storeID_PC);
                    command.Parameters.AddWithValue("@storeID_Device", storeID_Device);

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            string temp = reader.GetString(0);
                            bool ignore = false;
                            // Any nonzero IsIgnored counts as ignored, e.g. 1 or 2 give true and 0
                            // gives false.
                            int i = reader.GetInt32(1);
                            if (i != 0)
                            {
                                ignore = true;
                            }

                            // Keeps the first row for each EntryID, so a repeated key does not
                            // make Dictionary.Add throw.
                            if (!folders.ContainsKey(temp))
                            {
                                folders.Add(temp, new FTIgnoredFolder(temp, ignore));
                            }
                        }

                        reader.Close();
                    }
                }

                if (folders == null)
                {
                    folders = GetPartnersIgnoredFolders();
                    partnersFolders = true;
                }
                else
                {
                    // No rows for this pair: the rows stored for every pairing are used instead,
                    // and partnersFolders is set so the caller can tell the values came from other
                    // pairings.
                    if (folders.Count <= 0)
                    {
                        folders = GetPartnersIgnoredFolders();

                        if (folders.Count >= 0)
                        {
                            partnersFolders = true;
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                // Only the message is logged. partnersFolders stays false if the failure came
                // before the fallback.
                FTLog.Error(ex.Message);
            }

            return folders;
        }

        /// <summary>
        /// Opens the shared connection when it is not open. Unlike most methods here, it has no
        /// catch, so a failure to open reaches the caller.
        /// </summary>
        public bool IsDBUpgradable(int version)
        {
            bool checkDBVersionNecessary = false;

            if (this.Connection.State != ConnectionState.Open)
            {
                this.Connection.Open();
            }

            using (SQLiteCommand command = this.Connection.CreateCommand())
            {
            }

            return checkDBVersionNecessary;
        }

        #endregion

        #region files

        /// <summary>
        /// Maps FolderPath to FTIgnoredFolder for one PC/device pair and data type. If that pair
        /// has no rows, it falls back to every pairing's virtual paths, mapped through
        /// fileSyncFolders, and sets partnersFolders only when that fallback finds something.
        /// Errors are logged, and the dictionary built so far is returned.
        /// </summary>
        public Dictionary<string, FTIgnoredFolder> GetIgnoredFileFolders(string pc_id, string dev_id, int dataType, FTFileSyncFolders fileSyncFolders, out bool partnersFolders)
        {
            partnersFolders = false;
            Dictionary<string, FTIgnoredFolder> folders = new Dictionary<string, FTIgnoredFolder>();

            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    // dataType is an int formatted straight into the SQL text, while the two ID
                    // strings are bound parameters.
                    command.CommandText = String.Format("SELECT FolderPath, IsIgnored FROM tblIgnoredFileFolders, tblSyncFiles WHERE SyncID = tblSyncFiles.ID AND PC_ID = @pc_id AND Dev_ID = @dev_id AND DataType = {0}", dataType);
                    command.Parameters.AddWithValue("@pc_id", pc_id);
                    command.Parameters.AddWithValue("@dev_id", dev_id);

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // A row that cannot be read, e.g. a NULL IsIgnored that makes GetInt32
                            // throw, is skipped, and the loop goes on with the next row.
                            try
                            {
                                string temp = reader.GetString(0);
                                bool ignore = false;
                                int i = reader.GetInt32(1);
                                if (i != 0)
                                {
                                    ignore = true;
                                }

                                if (!folders.ContainsKey(temp))
                                {
                                    folders.Add(temp, new FTIgnoredFolder(temp, ignore));
                                }
                            }
                            catch
                            {
                            }
                        }

                        reader.Close();
                    }
                }

                if (folders == null)
                {
                    folders = GetPartnersIgnoredFileFolders(dataType, fileSyncFolders);
                    partnersFolders = true;
                }
                else
                {
                    // An empty result for this pair triggers the fallback; partnersFolders turns
                    // true only when the fallback returns at least one entry.
                    if (folders.Count <= 0)
                    {
                        folders = GetPartnersIgnoredFileFolders(dataType, fileSyncFolders);

                        if (folders.Count > 0)
                        {
                            partnersFolders = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            } 
            return folders;
        }

        /// <summary>
        /// Returns the stored ignore flag for one data type and SyncID, and defaults to true
        /// (ignored) when the value cannot be read. With no row, autoGenerate picks between
        /// deriving the flag from all pairings and throwing FTSettingNotInDB. That exception
        /// reaches the caller, also when GetPartnersIgnoredDataType throws it; any other error is
        /// logged and true is returned.
        /// </summary>
        public bool GetIgnoredDataType(int dataType, string syncID, bool autoGenerate)
        {
            bool ignoreDataType = true;

            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    command.CommandText = String.Format("SELECT IsIgnored FROM tblIgnoredDataTypes WHERE SyncID = @syncID AND DataType={0}", dataType);
                    command.Parameters.AddWithValue("@syncID", syncID);

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            try
                            {
                                int i = reader.GetInt32(0);
                                // Only a stored 0 clears the flag. A stored 1 keeps true, and a
                                // NULL makes GetInt32 throw into the empty catch, which also keeps
                                // true.
                                if (i == 0)
                                {
                                    ignoreDataType = false;
                                }
                            }
                            catch
                            {
                            }
                        }
                        else
                        {
                            // No row for this SyncID: with autoGenerate the flag comes from the
                            // other pairings' settings; without it the caller learns that the
                            // setting is missing.
                            if (autoGenerate)
                            {
                                ignoreDataType = GetPartnersIgnoredDataType(dataType);
                            }
                            else
                            {
                                throw new FTSettingNotInDB();
                            }
                        }

                        reader.Close();
                    }
                }
            }
            catch(FTSettingNotInDB ex)
            {
                throw ex;
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }

            return ignoreDataType;
        }

        /// <summary>
        /// Derives an ignore flag from every pairing's setting for dataType. If no pairing has a
        /// row, it throws FTSettingNotInDB. Otherwise it returns false as soon as at least one
        /// pairing has IsIgnored = 0. Example: three rows with 1, 1, 0 give a count of 1 and return
        /// false; three rows all 1 give 0 and return true.
        /// </summary>
        bool GetPartnersIgnoredDataType(int dataType)
        {
            bool ignoreDataType = true;

            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    // The quoted '{0}' is compared as text against an INTEGER-affinity column;
                    // SQLite converts it to a number first, so '3' matches a stored 3.
                    command.CommandText = String.Format("SELECT COUNT(*) FROM tblIgnoredDataTypes WHERE DataType='{0}';", dataType);

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            int i = reader.GetInt32(0);
                            // The reader is closed before the same command runs the next query.
                            reader.Close();

                            if (i == 0)
                            {
                                throw new FTSettingNotInDB();
                            }
                        }
                        else
                        {
                            throw new FTSettingNotInDB();
                        }
                    }

                    // Counts the pairings that have this data type enabled; one such pairing is
                    // enough to return false.
                    command.CommandText = String.Format("SELECT COUNT(*) FROM tblIgnoredDataTypes WHERE DataType='{0}' AND IsIgnored=0", dataType);

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            int i = reader.GetInt32(0);
                            if (i > 0)
                            {
                                ignoreDataType = false;
                            }
                        }

                        reader.Close();
                    }
                }
            }
            catch (FTSettingNotInDB ex)
            {
                throw ex;
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }

            return ignoreDataType;
        }

        /// <summary>
        /// Reads every pairing's rows for dataType and turns each VirtualPath into two keys with
        /// the same ignore flag: the path fileSyncFolders.GetRealEntryPath resolves, and the path
        /// GetDriveRealEntryPath builds under this.Drive. dataType is cast to
        /// FTFileSyncFolders.FTSpecialFolders, so callers must pass values of that enum. An error
        /// on any row ends the loop; it is logged and the entries gathered so far are returned.
        /// </summary>
        Dictionary<string, FTIgnoredFolder> GetPartnersIgnoredFileFolders(int dataType, FTFileSyncFolders fileSyncFolders)
        {
            Dictionary<string, FTIgnoredFolder> folders = new Dictionary<string, FTIgnoredFolder>();

            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    command.CommandText = String.Format("SELECT VirtualPath, IsIgnored FROM tblIgnoredFileFolders WHERE DataType = {0}", dataType);

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            string temp = "";
                            string virtualPath = reader.GetString(0);
                            bool ignore = false;
                            int i = reader.GetInt32(1);
                            if (i != 0)
                            {
                                ignore = true;
                            }

                            // Both mappings receive an empty string as their last argument.
                            temp = fileSyncFolders.GetRealEntryPath(virtualPath, (FTFileSyncFolders.FTSpecialFolders)dataType, "");
                            // When two rows map to the same path, the first one returned wins.
                            if (!folders.ContainsKey(temp))
                            {
                                folders.Add(temp, new FTIgnoredFolder(temp, ignore));
                            }

                            // add drive folder
                            string driveTemp = FTFileSyncFolders.GetDriveRealEntryPath(virtualPath, this.Drive, (FTFileSyncFolders.FTSpecialFolders)dataType, "");
                            if (!folders.ContainsKey(driveTemp))
                            {
                                folders.Add(driveTemp, new FTIgnoredFolder(driveTemp, ignore));
                            }
                        }

                        reader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }

            return folders;
        }

        /// <summary>
        /// Returns the distinct, non-empty FolderPath values for dirType, in the order the query
        /// yields them; errors are logged and whatever was collected is returned.
        /// </summary>
        public List<string> GetCustomFolders(int dirType)
        {
            List<string> values = new List<string>();

            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    command.CommandText = String.Format("SELECT FolderPath FROM tblCustomFolders WHERE DirType = {0}", dirType);

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            string folderName = reader.GetString(0);
                            if (!String.IsNullOrEmpty(folderName))
                            {
                                // List.Contains removes duplicates because the index on FolderPath
                                // does not enforce uniqueness.
                                if (!values.Contains(folderName))
                                {
                                    values.Add(folderName);
                                }
                            }
                        }

                        reader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }

            return values;
        }

        /// <summary>
        /// Adds folderName with dirType unless the path already exists. An existing row with the
        /// same DirType returns true and one with another DirType returns false, in both cases
        /// without writing. Example: a path stored with DirType 2 and requested with 3 returns
        /// false and stays at 2. A new path is inserted and true is returned; any error returns
        /// false.
        /// </summary>
        public bool AddCustomFolder(string folderName, int dirType)
        {
            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    command.CommandText = "SELECT DirType FROM tblCustomFolders WHERE FolderPath = ?";
                    // "?" is a positional marker, so it binds by order, not by the name
                    // "FolderPath".
                    SQLiteParameter parameter = command.Parameters.Add("FolderPath", DbType.String);
                    parameter.Value = folderName;

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        // Only the first matching row's DirType is compared.
                        if (reader.Read())
                        {
                            int i = reader.GetInt32(0);
                            reader.Close();

                            if (dirType != i)
                            {
                                return false;
                            }

                            return true;
                        }

                        reader.Close();
                    }

                    // dirType is formatted into the SQL text; the path is bound as a parameter.
                    command.CommandText = String.Format("INSERT INTO tblCustomFolders (FolderPath, DirType) VALUES(?, {0})", dirType);
                    SQLiteParameter parameter2 = command.Parameters.Add("FolderPath", DbType.String);
                    parameter2.Value = folderName;
                    command.ExecuteNonQuery();

                    return true;
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }

            return false;
        }

        /// <summary>
        /// Deletes every row with this FolderPath, whatever its DirType; a path with no row leaves
        /// the table unchanged and raises no error.
        /// </summary>
        public void RemoveCustomFolder(string folderName)
        {
            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    command.CommandText = "DELETE FROM tblCustomFolders WHERE FolderPath = ?";
                    SQLiteParameter parameter = command.Parameters.Add("FolderPath", DbType.String);
                    parameter.Value = folderName;
                    command.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
        }

        #endregion

        #region outlook

        /// <summary>
        /// Maps EntryID to FTIgnoredFolder across all pairings, with no SyncID filter. When
        /// pairings disagree about an EntryID, the flag of the row the query returns first is kept.
        /// Errors are logged and the partial dictionary is returned.
        /// </summary>
        Dictionary<string, FTIgnoredFolder> GetPartnersIgnoredFolders()
        {
            Dictionary<string, FTIgnoredFolder> folders = new Dictionary<string, FTIgnoredFolder>();

            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    command.CommandText = String.Format("SELECT EntryID, IsIgnored FROM tblIgnoredOutlookFolders");

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            string temp = reader.GetString(0);
                            bool ignore = false;
                            int i = reader.GetInt32(1);
                            if (i != 0)
                            {
                                ignore = true;
                            }

                            if (!folders.ContainsKey(temp))
                            {
                                folders.Add(temp, new FTIgnoredFolder(temp, ignore));
                            }
                        }

                        reader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }

            return folders;
        }
        
        /// <summary>
        /// Returns the tblSync ID for the store pair, inserting the pair with pc_ID when it is
        /// missing and then reading the new ID back. AUTOINCREMENT IDs start at 1, so -1 means no
        /// ID was found or an error was logged.
        /// </summary>
        public int AddStorePair(string storeID_PC, string storeID_Device, string pc_ID)
        {
            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                int syncID = -1;

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    command.CommandText = "SELECT ID FROM tblSync WHERE StoreID_PC = @storeID_PC AND StoreID_Device = @storeID_Device";
                    command.Parameters.AddWithValue("@storeID_PC", storeID_PC);
                    command.Parameters.AddWithValue("@storeID_Device", storeID_Device);

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            syncID = reader.GetInt32(0);
                        }

                        reader.Close();
                    }

                    // An existing pair is returned as is; its stored PC_ID is not updated to
                    // pc_ID.
                    if (syncID >= 0)
                    {
                        return syncID;
                    }

                    // The two store parameters from the SELECT remain on the command and are
                    // reused here and in the SELECT below. VALUES follows the column order ID,
                    // StoreID_PC, StoreID_Device, PC_ID, and the NULL ID makes SQLite assign the
                    // next key, e.g. 1 in an empty table.
                    command.CommandText = "INSERT INTO tblSync VALUES(NULL, @storeID_PC, @storeID_Device, @pc_ID)";
                    command.Parameters.AddWithValue("@pc_ID", pc_ID);
                    command.ExecuteNonQuery();

                    // Reads the generated ID back through the unique pair instead of asking the
                    // connection for the last inserted row.
                    command.CommandText = "SELECT ID FROM tblSync WHERE StoreID_PC = @storeID_PC AND StoreID_Device = @storeID_Device";

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            syncID = reader.GetInt32(0);
                        }

                        reader.Close();
                    }

                    return syncID;
                }
            }
            catch(Exception ex)
            {
                FTLog.Error(ex.Message);

                return -1;
            }
        }


        /// <summary>
        /// Same select, insert and reselect pattern as AddStorePair, but against tblSyncFiles. The
        /// pc_ID and dev_ID parameters bound for the first SELECT are reused by the INSERT and by
        /// the second SELECT; -1 means not found or a logged error.
        /// </summary>
        public int AddSyncID(string pc_ID, string dev_ID)
        {
            try
            {

                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                int syncID = -1;

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    command.CommandText = "SELECT ID FROM tblSyncFiles WHERE PC_ID = @pc_ID AND Dev_ID = @dev_ID";
                    command.Parameters.AddWithValue("@pc_ID", pc_ID);
                    command.Parameters.AddWithValue("@dev_ID", dev_ID);

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            syncID = reader.GetInt32(0);
                        }

                        reader.Close();
                    }

                    if (syncID >= 0)
                    {
                        return syncID;
                    }

                    // NULL again lets SQLite assign the ID; the columns are ID, PC_ID, Dev_ID.
                    command.CommandText = "INSERT INTO tblSyncFiles VALUES(NULL, @pc_ID, @dev_ID)";
                    command.ExecuteNonQuery();

                    command.CommandText = "SELECT ID FROM tblSyncFiles WHERE PC_ID = @pc_ID AND Dev_ID = @dev_ID";

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            syncID = reader.GetInt32(0);
                        }

                        reader.Close();
                    }

                    return syncID;
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);

                return -1;
            }
        }

        /// <summary>
        /// Inserts or updates the ignore flag for one data type and SyncID, writing only when the
        /// row is missing or its stored meaning differs. Example: a stored 0 with isIgnored true is
        /// updated to 1; a stored 2 with isIgnored true is left alone, because any nonzero already
        /// counts as ignored. Errors are logged.
        /// </summary>
        public void SetIgnoredDataType(int dataType, bool isIgnored, int syncID)
        {
            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    command.CommandText = String.Format("SELECT ID, IsIgnored FROM tblIgnoredDataTypes WHERE SyncID = {0} AND DataType = {1}", syncID, dataType);

                    int id = -1;
                    int ignore = 0;
                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            id = reader.GetInt32(0);
                            ignore = reader.GetInt32(1);
                        }

                        reader.Close();
                    }

                    // id stays -1 when no row matched, because AUTOINCREMENT IDs are never
                    // negative.
                    if (id < 0)
                    {
                        if (isIgnored)
                        {
                            ignore = 1;
                        }
                        else
                        {
                            ignore = 0;
                        }

                        //new
                        command.CommandText = String.Format("INSERT INTO tblIgnoredDataTypes (DataType, IsIgnored, SyncID) VALUES('{0}', '{1}', {2})", dataType, ignore, syncID);
                        command.ExecuteNonQuery();
                    }
                    else
                    {
                        // True only when the stored meaning (0 or nonzero) and the requested flag
                        // disagree, so identical calls cause no write.
                        if ((ignore == 0 && isIgnored == true) || (ignore != 0 && isIgnored == false))
                        {
                            if (isIgnored)
                            {
                                ignore = 1;
                            }
                            else
                            {
                                ignore = 0;
                            }

                            command.CommandText = String.Format("UPDATE tblIgnoredDataTypes SET IsIgnored = {0} WHERE ID = {1}", ignore, id);
                            command.ExecuteNonQuery();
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
        /// Inserts or updates the ignore flag for one EntryID and SyncID, using the same
        /// compare-before-write rule as SetIgnoredDataType. folderPath is written only when the row
        /// is created, never on an update. Errors are logged.
        /// </summary>
        public void AddIgnoredFolder(string entryID, string folderPath, bool isIgnored, int syncID)
        {
            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    // syncID is formatted into the text and entryID is bound; @entryID stays on
                    // the command for the INSERT below.
                    command.CommandText = String.Format("SELECT ID, IsIgnored FROM tblIgnoredOutlookFolders WHERE EntryID = @entryID AND SyncID = {0}", syncID);
                    command.Parameters.AddWithValue("@entryID", entryID);

                    int id = -1;
                    int ignore = 0;
                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            id = reader.GetInt32(0);
                            ignore = reader.GetInt32(1);
                        }

                        reader.Close();
                    }

                    if (id < 0)
                    {
                        if (isIgnored)
                        {
                            ignore = 1;    
                        }
                        else
                        {
                            ignore = 0;
                        }

                        //new
                        command.CommandText = String.Format("INSERT INTO tblIgnoredOutlookFolders (FolderPath, EntryID, IsIgnored, SyncID) VALUES(@folderPath, @entryID, '{0}', {1})", ignore, syncID);
                        // Only @folderPath is added here; @entryID is already bound from the
                        // lookup.
                        SQLiteParameter parameter = command.Parameters.Add("@folderPath", DbType.String);
                        parameter.Value = folderPath;
                        command.ExecuteNonQuery();
                    }
                    else
                    {
                        if ((ignore == 0 && isIgnored == true) || (ignore != 0 && isIgnored == false))
                        {
                            if (isIgnored)
                            {
                                ignore = 1;
                            }
                            else
                            {
                                ignore = 0;
                            }

                            // Only IsIgnored changes; EntryID, FolderPath and SyncID keep their
                            // stored values.
                            command.CommandText = String.Format("UPDATE tblIgnoredOutlookFolders SET IsIgnored = {0} WHERE ID = {1}", ignore, id);
                            command.ExecuteNonQuery();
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
        /// Inserts or updates the ignore flag for one folder path, SyncID and data type, following
        /// the compare-before-write rule used above. virtualPath is stored only when the row is
        /// created. Errors are logged.
        /// </summary>
        public void AddIgnoredFolderFiles(string folderPath, bool isIgnored, int syncID, int dataType, string virtualPath)
        {
            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    command.CommandText = String.Format("SELECT ID, IsIgnored FROM tblIgnoredFileFolders WHERE FolderPath = ? AND SyncID = {0} AND DataType = {1}", syncID, dataType);
                    SQLiteParameter parameter = command.Parameters.Add("FolderPath", DbType.String);
                    parameter.Value = folderPath;

                    int id = -1;
                    int ignore = 0;
                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            id = reader.GetInt32(0);
                            ignore = reader.GetInt32(1);
                        }

                        reader.Close();
                    }

                    if (id < 0)
                    {
                        if (isIgnored)
                        {
                            ignore = 1;
                        }
                        else
                        {
                            ignore = 0;
                        }

                        //new
                        command.CommandText = String.Format("INSERT INTO tblIgnoredFileFolders (FolderPath, IsIgnored, SyncID, DataType, VirtualPath) VALUES(?, '{0}', {1}, {2}, ?)", ignore, syncID, dataType);
                        // The parameters must be cleared because both "?" markers bind by
                        // position; the lookup's parameter would otherwise take the first slot,
                        // and VirtualPath would receive the wrong value.
                        command.Parameters.Clear();
                        SQLiteParameter parameter2 = command.Parameters.Add("FolderPath", DbType.String);
                        parameter2.Value = folderPath;
                        SQLiteParameter parameter3 = command.Parameters.Add("VirtualPath", DbType.String);
                        parameter3.Value = virtualPath;
                        command.ExecuteNonQuery();
                    }
                    else
                    {
                        if ((ignore == 0 && isIgnored == true) || (ignore != 0 && isIgnored == false))
                        {
                            if (isIgnored)
                            {
                                ignore = 1;
                            }
                            else
                            {
                                ignore = 0;
                            }

                            // Updates by row ID; the stored FolderPath and VirtualPath stay as
                            // first inserted.
                            command.CommandText = String.Format("UPDATE tblIgnoredFileFolders SET IsIgnored = {0} WHERE ID = {1}", ignore, id);
                            command.ExecuteNonQuery();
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
        /// Deletes the row for this EntryID and SyncID after looking up its ID. With no match,
        /// nothing is deleted; the unique index allows at most one such row.
        /// </summary>
        public void RemoveIgnoredFolder(string entryID, int syncID)
        {
            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    command.CommandText = String.Format("SELECT ID FROM tblIgnoredOutlookFolders WHERE EntryID = @entryID AND SyncID = {0}", syncID);
                    command.Parameters.AddWithValue("@entryID", entryID);

                    int id = -1;
                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            id = reader.GetInt32(0);
                        }

                        reader.Close();
                    }

                    if (id >= 0)
                    {
                        command.CommandText = String.Format("DELETE FROM tblIgnoredOutlookFolders WHERE ID = {0}", id);
                        command.ExecuteNonQuery();
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
        }

        /// <summary>
        /// Deletes every EntryID ignore row of the store pair. If the pair is not in tblSync, the
        /// subquery yields NULL, "SyncID = NULL" matches no row, and nothing is deleted.
        /// </summary>
        public void RemoveIgnoredFolders(string storeID1, string storeID2)
        {
            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    command.CommandText = "DELETE FROM tblIgnoredOutlookFolders WHERE SyncID = (SELECT ID FROM tblSync WHERE StoreID_PC = @storeID1 AND StoreID_Device = @storeID2)";
                    command.Parameters.AddWithValue("@storeID1", storeID1);
                    command.Parameters.AddWithValue("@storeID2", storeID2);
                    command.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }
        }

        /// <summary>
        /// Returns a two-element array holding the source folder's flag first and the parent's
        /// second, each null when that EntryID has no row for the store pair. Here only a stored 1
        /// counts as ignored; any other value reads as false. On error, null is returned in place
        /// of the array.
        /// </summary>
        public FTIgnoredFolder[] GetIgnoredFolderWithParent(string entryID, string parentEntryID, string storeID_PC, string storeID_Device)
        {
            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                FTIgnoredFolder sourceFolder = null;
                FTIgnoredFolder parentFolder = null;

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    // Parameters persist when CommandText changes, so both queries below share the
                    // store IDs; @entryID also stays bound during the parent query.
                    command.Parameters.AddWithValue("@storeID_PC", storeID_PC);
                    command.Parameters.AddWithValue("@storeID_Device", storeID_Device);

                    // source folder
                    command.CommandText = "SELECT IsIgnored FROM tblIgnoredOutlookFolders, tblSync WHERE tblSync.ID = SyncID AND EntryID = @entryID AND StoreID_PC = @storeID_PC AND StoreID_Device = @storeID_Device";
                    command.Parameters.AddWithValue("@entryID", entryID);

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            int ignore = reader.GetInt32(0);
                            bool ignoreBool = false;
                            if (ignore == 1)
                            {
                                ignoreBool = true;
                            }

                            sourceFolder = new FTIgnoredFolder(entryID, ignoreBool);
                        }

                        reader.Close();
                    }

                    // parent folder
                    command.CommandText = "SELECT IsIgnored FROM tblIgnoredOutlookFolders, tblSync WHERE tblSync.ID = SyncID AND EntryID = @parentEntryID AND StoreID_PC = @storeID_PC AND StoreID_Device = @storeID_Device";
                    command.Parameters.AddWithValue("@parentEntryID", parentEntryID);

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            int ignore = reader.GetInt32(0);
                            bool ignoreBool = false;
                            if (ignore == 1)
                            {
                                ignoreBool = true;
                            }

                            parentFolder = new FTIgnoredFolder(parentEntryID, ignoreBool);
                        }

                        reader.Close();
                    }
                }

                return new FTIgnoredFolder[] { sourceFolder, parentFolder };
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);

                return null;
            }
        }

        /// <summary>
        /// Returns the tblSync ID for the store pair, creating the pair through AddStorePair with
        /// an empty pc_ID when it is missing. It returns -1 when the lookup fails and is logged, or
        /// when AddStorePair fails.
        /// </summary>
        public int GetSyncID(string storeID1, string storeID2)
        {
            int syncID = -1;

            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    command.CommandText = "SELECT ID FROM tblSync WHERE StoreID_PC = @storeID1 AND StoreID_Device = @storeID2";
                    command.Parameters.AddWithValue("@storeID1", storeID1);
                    command.Parameters.AddWithValue("@storeID2", storeID2);

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            syncID = reader.GetInt32(0);
                        }

                        reader.Close();
                    }

                    // Only a missing pair causes an insert; AddStorePair selects once more before
                    // it inserts.
                    if (syncID < 0)
                    {
                        syncID = AddStorePair(storeID1, storeID2, "");
                    }
                }
            }
            catch(Exception ex)
            {
                FTLog.Error(ex.Message);
            }

            return syncID;
        }

        /// <summary>
        /// Returns the tblSyncFiles ID for the PC/device pair, creating it through AddSyncID when
        /// it is missing. It returns -1 when the lookup fails and is logged, or when AddSyncID
        /// fails.
        /// </summary>
        public int GetSyncIDFiles(string pc_id, string dev_id)
        {
            int syncID = -1;

            try
            {
                if (this.Connection.State != ConnectionState.Open)
                {
                    this.Connection.Open();
                }

                using (SQLiteCommand command = this.Connection.CreateCommand())
                {
                    command.CommandText = "SELECT ID FROM tblSyncFiles WHERE PC_ID = @pc_id AND Dev_ID = @dev_id";
                    command.Parameters.AddWithValue("@pc_id", pc_id);
                    command.Parameters.AddWithValue("@dev_id", dev_id);

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            syncID = reader.GetInt32(0);
                        }

                        reader.Close();
                    }

                    if (syncID < 0)
                    {
                        syncID = AddSyncID(pc_id, dev_id);
                    }
                }
            }
            catch (Exception ex)
            {
                FTLog.Error(ex.Message);
            }

            return syncID;
        }

        #endregion

        /// <summary>
        /// Disposes the stored transaction, then closes and disposes the connection only while the
        /// database file exists; errors in either step are swallowed. Reading Connection here
        /// builds a connection if none existed yet, and that connection is then disposed straight
        /// away.
        /// </summary>
        public void Dispose()
        {
            try
            {
                if (this.Transaction != null) { Transaction.Dispose(); }
            }
            catch
            {
            }

            try
            {
                // When the file is absent, the connection is neither closed nor disposed.
                if (File.Exists(DatabasePath))
                {
                    if (this.Connection.State != ConnectionState.Closed)
                    {
                        this.Connection.Close();
                    }

                    this.Connection.Dispose();
                }
            }
            catch
            {
            }
        }
    }
}
