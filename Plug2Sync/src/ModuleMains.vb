' Holds shared state and helpers for an Outlook synchronization program: global change
' collections, drive and Outlook version details, mappings from item types to Outlook default
' folders and to settings or filter objects, and the SQLite database setup. InitDB must run before
' any database helper; it builds the shared FTDbHelper.SQLConnection, passes it to FTSettings, and
' calls CreateDB to add any missing tables and indexes inside one transaction. Each database
' helper opens the shared connection if it is closed and closes it again in Finally, so the
' connection is normally closed between calls, and CloseDB discards it. SetOutlookVersion reads
' the Outlook major version and the default PST path through a Redemption session only while
' OutlookVersion still holds its "-1" marker. Most failures are logged through FTLog and then
' either rethrown as a generic exception or answered with a default value.
#Region "Imports"

Imports System.IO
Imports System.Reflection
Imports System.Data.SQLite
Imports System.Text
Imports JaldaRel.Utils.DriveMonitor
Imports JaldaRel.Helpers
Imports JaldaRel.FileSyncCommon
Imports JaldaRel.FileSynchronization
Imports JaldaRel.OutlookFilters
Imports JaldaRel.Log

#End Region

Module ModuleMains


#Region "Variables"
    ''' <summary>
    ''' Module-wide licensing wrapper instance; it is declared without New, so it stays Nothing
    ''' until some code assigns it.
    ''' </summary>
    Public oLib4Team As JaldaRel.Licensing.Wrapper.CLib4Team

    ''' <summary>
    ''' When True, CallGarbageCollection forces a full collection and waits for finalizers; when
    ''' False, that call does nothing.
    ''' </summary>
    Public NoGC As Boolean = True

    ''' <summary>
    ''' The left/right new, modified, paired and deleted item collections are declared without New,
    ''' so each stays Nothing until code assigns a Collection to it.
    ''' </summary>
    Public NewItemsLeftCollection As Microsoft.VisualBasic.Collection

    Public NewItemsRightCollection As Microsoft.VisualBasic.Collection

    Public ModifiedItemsLeftCollection As Microsoft.VisualBasic.Collection

    Public ModifiedItemsRightCollection As Microsoft.VisualBasic.Collection

    Public NewPairsCollection As Microsoft.VisualBasic.Collection

    Public DeletesLeftCollection As Microsoft.VisualBasic.Collection

    Public DeletesRightCollection As Microsoft.VisualBasic.Collection

    ''' <summary>
    ''' The String field is set from the integer -1, so it holds "-1". SetOutlookVersion compares it
    ''' with -1 to decide whether the version has been read yet.
    ''' </summary>
    Public OutlookVersion As String = -1

    ''' <summary>
    ''' Shared flag, False by default; nothing in this module reads it.
    ''' </summary>
    Public ShowMarkedForSync As Boolean = False


    ''' <summary>
    ''' Optional password for the SQLite file; InitDB adds it to the connection string only when it
    ''' is not empty.
    ''' </summary>
    Private DatabasePassword As String
    Public PSTNames As String
    Public DefaultPSTStorePath As String
    Public ActivationState As Integer
    Public Const MAPI_E_NOT_FOUND = -2147221233
#End Region

#Region "Variables for database"

    Private LastDriveIDValue As String
    ''' <summary>
    ''' Shared identifier of the most recently used drive, kept in a plain backing field with no
    ''' validation.
    ''' </summary>
    Public Property LastDriveID() As String
        Get
            Return LastDriveIDValue
        End Get
        Set(ByVal value As String)
            LastDriveIDValue = value
        End Set
    End Property

    Private _ActiveDrive As FTDrive
    ''' <summary>
    ''' Drive that IsDriveExists checks. It is Nothing until assigned, and in that case
    ''' IsDriveExists returns False.
    ''' </summary>
    Public Property ActiveDrive() As FTDrive
        Get
            Return _ActiveDrive
        End Get
        Set(ByVal value As FTDrive)
            _ActiveDrive = value
        End Set
    End Property


#End Region

#Region "Performance"
    Public Sub PerformanceOutput(ByVal message As String)
    End Sub
#End Region

#Region "Functions"

    ''' <summary>
    ''' Maps an item-type number to a Redemption default-folder constant. For example, 2 gives
    ''' olFolderContacts and 5 gives olFolderNotes; any value outside 0 to 5 falls through to 0.
    ''' </summary>
    Public Function ItemTypeToFolderType(ByVal ItemType As Long) As Long
        If ItemType = 0 Then
            Return Redemption.rdoDefaultFolders.olFolderInbox
        ElseIf ItemType = 1 Then
            Return Redemption.rdoDefaultFolders.olFolderCalendar
        ElseIf ItemType = 2 Then
            Return Redemption.rdoDefaultFolders.olFolderContacts
        ElseIf ItemType = 3 Then
            Return Redemption.rdoDefaultFolders.olFolderTasks
        ElseIf ItemType = 4 Then
            Return Redemption.rdoDefaultFolders.olFolderJournal
        ElseIf ItemType = 5 Then
            Return Redemption.rdoDefaultFolders.olFolderNotes
        End If

        Return 0
    End Function


    ''' <summary>
    ''' An empty name or a name ending in a backslash (a directory path) counts as missing.
    ''' Otherwise Dir with FileAttribute.Normal returns the first matching name, or "" when nothing
    ''' matches.
    ''' </summary>
    Public Function FileExists(ByVal fName As String) As Boolean
        If (fName = "" Or Right(fName, 1) = "\") Then
            Return False
        End If
        Return Dir(fName, FileAttribute.Normal) <> ""
    End Function


    ''' <summary>
    ''' Key 1 reads from HKEY_CURRENT_USER and any other value from HKEY_LOCAL_MACHINE. The value is
    ''' returned through the ByRef oNameValue. The function returns True only when a value was
    ''' found; a missing key or value leaves oNameValue as Nothing and the function falls through to
    ''' its default return, False.
    ''' </summary>
    Public Function ReadRegistryValue(ByVal Key As Short, ByVal sKey As String, ByVal sKeyName As String, ByRef oNameValue As Object) As Boolean
       Try
           If Key = 1 Then
                oNameValue = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & sKey, sKeyName, Nothing)
            Else
                oNameValue = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\" & sKey, sKeyName, Nothing)
            End If
            If Not oNameValue Is Nothing Then
                Return True
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Returns the saved settings object for a data type, late bound because the function has no
    ''' declared return type. Any type without its own settings, including unknown values, gets the
    ''' universal filter settings, and so does any exception.
    ''' </summary>
    Public Function GetSettings(ByVal DefItemType As Integer)
        Try
            Select Case DefItemType
                Case FTOutlookDataType.outlook_items_calendar
                    Return SettingsCalendarFilter.Default
                Case FTOutlookDataType.outlook_items_contacts
                    Return SettingsContactFilter.Default
                Case FTOutlookDataType.outlook_items_tasks
                    Return SettingsTaskFilter.Default
                Case FTOutlookDataType.outlook_items_journal
                    Return SettingsJournalFilter.Default
                Case FTOutlookDataType.outlook_items_mail
                    Return SettingsEmailFilter.Default
                Case Else
                    Return SettingsUniversalFilter.Default
            End Select
        Catch excThrown As Exception
            FTLog.Error(excThrown.Message)
            Return SettingsUniversalFilter.Default
        End Try
    End Function


    ''' <summary>
    ''' Returns True as soon as any category in Categories is contained in CategoriesSettings, which
    ''' is late bound and must expose Contains. An empty array gives False. Any error, such as a
    ''' Nothing array, is logged and rethrown as a generic exception.
    ''' </summary>
    Public Function ExistCategory(ByRef Categories As Object(), ByVal CategoriesSettings As Object) As Boolean
        Dim FoundFlag As Boolean = False
        Dim Category = ""
        Try
            For Each Category In Categories
                If CategoriesSettings.Contains(Category) Then
                    FoundFlag = True
                    Exit For
                End If
            Next

            Return FoundFlag
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in ModuleMains_ExistCategory()")
        End Try
    End Function

    ''' <summary>
    ''' Settings is late bound and must expose DefaultItemType, SyncInLast, SyncWeeks and
    ''' SyncDoNotCompleted. Returns True for an old date or a completed task under the active
    ''' options, and False otherwise. ErrorLine is only updated to follow progress and does not
    ''' appear in the logged message.
    ''' </summary>
    Public Function CheckDateStatus(ByVal myDate As Date, ByRef Settings As Object, Optional ByVal Status As Long = -1) As Boolean
        Dim ErrorLine As Integer
        Try
            ErrorLine = 100
            With Settings
                ErrorLine = 110
                If (.DefaultItemType = 0 Or .DefaultItemType = 1 Or .DefaultItemType = 4) Then   'mail/contact/journal
                    ErrorLine = 120
                    If (.SyncInLast) Then
                        ErrorLine = 130
                        ' The cutoff is SyncWeeks times 7 days before now. With SyncWeeks = 2, any
                        ' date more than 14 days old returns True.
                        If (myDate < Now.AddDays(-.SyncWeeks * 7)) Then Return True
                    End If
                    ErrorLine = 140
                ElseIf (.DefaultItemType = 3) Then 'task
                    ErrorLine = 150
                    If (.SyncDoNotCompleted) Then
                        If (Status = 2) Then 'olTaskComplete
                            Return True
                        End If
                    End If
                End If
            End With

            Return False
        Catch excThrown As Exception
            FTLog.Error(excThrown.Message)
            Throw New Exception("Error have been already logged in ModuleMains_CheckDate()")
        End Try
    End Function

    ''' <summary>
    ''' Runs the Redemption session only once per process, while OutlookVersion is still "-1". After
    ''' a successful run the cached major version makes later calls do nothing.
    ''' </summary>
    Public Sub SetOutlookVersion()
        Dim iRDOSession As Redemption.RDOSession
        Dim iRDOPstStore As Redemption.RDOPstStore
        Dim ErrorLine As Integer
        Try
            ErrorLine = 100
            If (OutlookVersion = -1) Then
                ErrorLine = 110
                iRDOSession = New Redemption.RDOSessionClass
                ErrorLine = 120
                ' Logon is attempted only when the new session is not already logged on. The
                ' session is logged off again after the version and PST path are read.
                If Not iRDOSession.LoggedOn Then
                    ErrorLine = 130
                    iRDOSession.Logon()
                End If

                ErrorLine = 140
                iRDOPstStore = iRDOSession.Stores.DefaultStore

                ErrorLine = 150
                ' Keeps the text before the first dot, so "16.0.1234" becomes "16". A version
                ' string without a dot makes IndexOf return -1, so Substring throws; the exception
                ' is logged and rethrown, and OutlookVersion stays "-1".
                OutlookVersion = iRDOSession.OutlookVersion.Substring(0, iRDOSession.OutlookVersion.IndexOf("."))
                ErrorLine = 160
                ' DefaultPSTStorePath is shared module state that comes from the session's default
                ' store.
                DefaultPSTStorePath = iRDOPstStore.PstPath
                ErrorLine = 180
                iRDOSession.Logoff()
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in ModuleMains_SetOutlookVersion()")
        End Try
    End Sub

    ''' <summary>
    ''' Returns a Collection of the EntryIDs in tblIgnoredOutlookFolders, with each EntryID used as
    ''' both value and key so callers can look it up by key. Errors are logged, not thrown, so the
    ''' caller gets whatever was collected before the failure, or an empty collection.
    ''' </summary>
    Public Function GetIgnoredOutlookFoldersCollection() As Collection
        Dim CustomersReader As SQLiteDataReader
        Dim SQLCommand As New SQLiteCommand
        Dim ErrorLine As Integer
        ' The result is created before the Try, so the function never returns Nothing, even when
        ' the connection is missing.
        GetIgnoredOutlookFoldersCollection = New Microsoft.VisualBasic.Collection
        Try
            If Not FTDbHelper.SQLConnection Is Nothing Then
                If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then
                    FTDbHelper.SQLConnection.Open()
                End If
                ErrorLine = 100
                SQLCommand = FTDbHelper.SQLConnection.CreateCommand
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If Not SQLCommand Is Nothing Then
                ErrorLine = 220
                SQLCommand.CommandText = "SELECT EntryID FROM tblIgnoredOutlookFolders"

                ErrorLine = 230
                CustomersReader = SQLCommand.ExecuteReader()
                ErrorLine = 235
                SQLCommand.Dispose()

            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If
            If Not CustomersReader Is Nothing Then
                ErrorLine = 240

                With CustomersReader
                    ' Iterate through the reader objects returned.
                    ' This will loop until nothing is returned.
                    While .Read()

                        ' Collection.Add throws when a key is already present. The unique index on
                        ' EntryID created in CreateDB keeps keys distinct, and an exception here
                        ' ends the loop with a partial result.
                        GetIgnoredOutlookFoldersCollection.Add(.GetString(0), .GetString(0), Nothing, Nothing)

                    End While

                    .Close()
                End With

            Else
                Throw New Exception("SQLReader Is Nothing")
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            Try
                ' Closes the shared connection even if it was open before this call, so later
                ' users must reopen it, as the other helpers here do.
                If FTDbHelper.SQLConnection.State = ConnectionState.Open Then
                    FTDbHelper.SQLConnection.Close()
                End If
            Catch

            End Try
            CustomersReader = Nothing
            SQLCommand = Nothing
        End Try


    End Function


#End Region

#Region "Database Functions"

    ''' <summary>
    ''' Creates the folder if needed, builds a new shared connection to Plug2Sync.db in it, and
    ''' hands the same connection object to FTSettings. The connection is not opened here; CreateDB
    ''' opens it and then closes it again. Calling this again replaces the shared connection object.
    ''' </summary>
    Public Sub InitDB(ByVal DbPath As String)
        FTDbHelper.SQLConnection = New SQLiteConnection
        Dim DatabasePath As String
        If Not FTDbHelper.SQLConnection Is Nothing Then

            With FTDbHelper.SQLConnection
                Dim strPath As String = DbPath
                Dim objDirInfo As New DirectoryInfo(strPath)

                If Not objDirInfo.Exists Then
                    objDirInfo.Create()
                End If
                DatabasePath = System.IO.Path.Combine(strPath, "Plug2Sync.db")
                ' Without a password the connection string has only the data source; otherwise the
                ' password is included.
                If String.IsNullOrEmpty(DatabasePassword) Then
                    .ConnectionString = "Data Source=" + DatabasePath + ";"
                Else
                    .ConnectionString = String.Format("Data Source={0};Password={1};", DatabasePath, DatabasePassword)
                End If
            End With

            ' We set the database connection of class FTSettings

            FTSettings.SQLConnection = FTDbHelper.SQLConnection
        Else
            Throw New Exception("SQLConnection is Nothing")
        End If

        ' Creating all tables and structure that do not exist yet
        CreateDB(DatabasePath)
    End Sub

    ''' <summary>
    ''' Every statement uses IF NOT EXISTS, so running this against an existing database only adds
    ''' missing tables and indexes and leaves data unchanged. All statements share one transaction,
    ''' so a failure rolls back every object created in this run before the error is logged and
    ''' rethrown.
    ''' </summary>
    Private Sub CreateDB(ByVal DatabasePath As String)
        Dim SQLCommand As SQLiteCommand
        Dim SQLTransaction As SQLiteTransaction = Nothing
        Dim ErrorLine As Integer
        Try
            If Not FTDbHelper.SQLConnection Is Nothing Then
                If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then
                    FTDbHelper.SQLConnection.Open()
                End If
                ErrorLine = 110
                SQLCommand = FTDbHelper.SQLConnection.CreateCommand
            Else
                Throw New Exception("SQLConnection is Nothing")
            End If
            ' If opening did not leave the connection open, the method returns without creating
            ' anything, and the Finally block still runs.
            If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then Exit Sub
            If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then
                FTDbHelper.SQLConnection.Open()
            End If
            ErrorLine = 100
            SQLTransaction = FTDbHelper.SQLConnection.BeginTransaction

            If Not SQLCommand Is Nothing Then
                With SQLCommand
                    ErrorLine = 120
                    ' tblVersion is only created here; no code in this module reads or writes it.
                    .CommandText = "CREATE TABLE IF NOT EXISTS ""tblVersion"" (""Plug2SyncVersion"" TEXT);"
                    ErrorLine = 130
                    .ExecuteNonQuery()

                    ErrorLine = 125
                    ' tblSync stores one row per sync pairing, with two PST IDs, a drive ID, a
                    ' sync type and the last sync time as an integer, and has lookup indexes on
                    ' both PST IDs.
                    .CommandText = "CREATE TABLE IF NOT EXISTS ""tblSync"" (""ID"" INTEGER PRIMARY KEY AUTOINCREMENT, ""PstID1"" TEXT DEFAULT """", ""PstID2"" TEXT DEFAULT """", ""DriveID"" TEXT DEFAULT """", ""SyncType"" INTEGER, ""LastSyncTime"" INTEGER);"
                    ErrorLine = 135
                    .ExecuteNonQuery()
                    .CommandText = "CREATE INDEX IF NOT EXISTS ""tblSync_PstID1_index"" on tblSync (PstID1);"
                    .ExecuteNonQuery()
                    .CommandText = "CREATE INDEX IF NOT EXISTS ""tblSync_PstID2_index"" on tblSync (PstID2);"
                    .ExecuteNonQuery()
                    ErrorLine = 140
                    .CommandText = "CREATE UNIQUE INDEX IF NOT EXISTS ""tblSync_ID_index"" on tblSync (ID ASC);"
                    ErrorLine = 150
                    .ExecuteNonQuery()

                    .CommandText = "CREATE TABLE IF NOT EXISTS ""tblDevices"" (""ID"" INTEGER PRIMARY KEY AUTOINCREMENT, ""DeviceName"" TEXT DEFAULT """", ""DeviceLetter"" TEXT DEFAULT """", ""SyncID"" TEXT DEFAULT """", ""SyncType"" INTEGER, ""LastSyncTime"" INTEGER);"
                    .ExecuteNonQuery()
                    .CommandText = "CREATE INDEX IF NOT EXISTS ""tblDevices_ID"" on tblDevices (ID);"
                    .ExecuteNonQuery()
                    .CommandText = "CREATE INDEX IF NOT EXISTS ""tblDevices_SyncID"" on tblDevices (SyncID);"
                    .ExecuteNonQuery()

                    ' Table Folders Creating
                    ErrorLine = 160
                    .CommandText = "CREATE TABLE IF NOT EXISTS ""tblFolders"" (""ID"" INTEGER PRIMARY KEY AUTOINCREMENT, ""EntryID1"" TEXT DEFAULT """", ""EntryID2"" TEXT DEFAULT """", ""SyncID"" INTEGER DEFAULT """", ""Hash1"" TEXT DEFAULT """", ""Hash2"" TEXT DEFAULT """", ""Active"" INTEGER);"
                    ErrorLine = 170
                    .ExecuteNonQuery()
                    .CommandText = "CREATE INDEX IF NOT EXISTS ""tblFolders_PstID1_index"" on tblFolders (EntryID1);"
                    .ExecuteNonQuery()
                    .CommandText = "CREATE INDEX IF NOT EXISTS ""tblFolders_PstID2_index"" on tblFolders (EntryID2);"
                    .ExecuteNonQuery()
                    ErrorLine = 180
                    .CommandText = "CREATE UNIQUE INDEX IF NOT EXISTS ""tblFolders_ID_index"" on tblFolders (ID ASC);"
                    ErrorLine = 190
                    .ExecuteNonQuery()

                    ' Table Items Creating
                    ErrorLine = 200
                    ' tblItems keeps each item's entry ID, subject, company and modification time
                    ' for side 1 and side 2, plus read flags and the owning FolderID. The separate
                    ' indexes on EntryID1 and EntryID2 allow lookups from either side.
                    .CommandText = "CREATE TABLE IF NOT EXISTS ""tblItems"" (""ID"" INTEGER PRIMARY KEY AUTOINCREMENT, ""EntryID1"" TEXT DEFAULT """", ""Subject1"" TEXT DEFAULT """", ""CompanyName1"" TEXT DEFAULT """", ""LastModificationTime1"" INTEGER, ""Read2"" INTEGER, ""EntryID2"" TEXT DEFAULT """", ""Subject2"" TEXT DEFAULT """", ""CompanyName2"" TEXT DEFAULT """", ""LastModificationTime2"" INTEGER, ""Read1"" INTEGER DEFAULT 0, ""FolderID"" INTEGER, ""UnRead"" INTEGER DEFAULT -1);"
                    ErrorLine = 210
                    .ExecuteNonQuery()

                    ErrorLine = 220
                    .CommandText = "CREATE UNIQUE INDEX IF NOT EXISTS ""tblItems_ID_index"" on tblItems (ID ASC);"
                    ErrorLine = 230
                    .ExecuteNonQuery()

                    ErrorLine = 233
                    .CommandText = "CREATE INDEX IF NOT EXISTS ""tblItems_EntryID1_index"" on tblItems (EntryID1);"
                    ErrorLine = 234
                    .ExecuteNonQuery()

                    ErrorLine = 235
                    .CommandText = "CREATE INDEX IF NOT EXISTS ""tblItems_EntryID2_index"" on tblItems (EntryID2);"
                    ErrorLine = 236
                    .ExecuteNonQuery()

                    ' Table File synchronization
                    ErrorLine = 239
                    .CommandText = "CREATE TABLE IF NOT EXISTS ""tblFiles"" (""ID"" INTEGER PRIMARY KEY AUTOINCREMENT, ""FileName"" TEXT DEFAULT """", ""LastModificationTime1"" INTEGER, ""LastModificationTime2"" INTEGER, ""FolderID"" INTEGER);"
                    .ExecuteNonQuery()

                    .CommandText = "CREATE UNIQUE INDEX IF NOT EXISTS ""tblFiles_index"" on tblFiles (ID);"
                    .ExecuteNonQuery()

                    .CommandText = "CREATE TABLE IF NOT EXISTS ""tblFileFolders"" (""ID"" INTEGER PRIMARY KEY AUTOINCREMENT, ""VirtualFolderName"" TEXT DEFAULT """", ""RealFolderName"" TEXT DEFAULT """", ""SyncID"" INTEGER, ""Active"" INTEGER);"
                    .ExecuteNonQuery()

                    ' The unique index on (RealFolderName, SyncID) allows only one row per real
                    ' folder in each sync.
                    .CommandText = "CREATE UNIQUE INDEX IF NOT EXISTS ""tblFileFolders_ID_index1"" on tblFileFolders (RealFolderName, SyncID);"
                    .ExecuteNonQuery()

                    .CommandText = "CREATE TABLE IF NOT EXISTS ""tblIgnoredOutlookFolders"" (""ID"" INTEGER PRIMARY KEY AUTOINCREMENT, ""EntryID"" TEXT DEFAULT """" );"
                    .ExecuteNonQuery()
                    .CommandText = "CREATE UNIQUE INDEX IF NOT EXISTS ""tblIgnoredOutlookFolders_ID_index"" on tblIgnoredOutlookFolders (ID ASC);"
                    .ExecuteNonQuery()
                    ErrorLine = 245
                    ' This unique index keeps EntryIDs distinct, which
                    ' GetIgnoredOutlookFoldersCollection relies on when it uses them as Collection
                    ' keys.
                    .CommandText = "CREATE UNIQUE INDEX IF NOT EXISTS ""tblIgnoredOutlookFolders_EntryID_index"" on tblIgnoredOutlookFolders (EntryID);"
                    .ExecuteNonQuery()


                    .CommandText = "CREATE TABLE IF NOT EXISTS ""tblIgnoredFolders"" (""ID"" INTEGER PRIMARY KEY AUTOINCREMENT, ""FullPath"" TEXT  DEFAULT """" );"
                    .ExecuteNonQuery()
                    .CommandText = "CREATE UNIQUE INDEX IF NOT EXISTS ""tblIgnoredFolders_ID_index"" on tblIgnoredFolders (ID ASC);"
                    .ExecuteNonQuery()
                    .CommandText = "CREATE INDEX IF NOT EXISTS ""tblIgnoredFolders_FullPath_index"" on tblIgnoredFolders (FullPath);"
                    .ExecuteNonQuery()

                    .CommandText = "CREATE TABLE IF NOT EXISTS ""tblStores"" (""ID"" INTEGER PRIMARY KEY AUTOINCREMENT, ""FilePath"" TEXT, ""Password"" TEXT);"
                    .ExecuteNonQuery()
                    .CommandText = "CREATE UNIQUE INDEX IF NOT EXISTS ""tblStores_ID_index"" on tblStores (ID ASC);"
                    .ExecuteNonQuery()


                    .CommandText = "CREATE TABLE IF NOT EXISTS ""tblComputers"" (""ID"" INTEGER PRIMARY KEY AUTOINCREMENT, ""ComputerName"" TEXT, ""ComputerID"" TEXT);"
                    .ExecuteNonQuery()

                    ' The unique index on ComputerName allows only one row per computer name.
                    .CommandText = "CREATE UNIQUE INDEX IF NOT EXISTS ""tblComputers_index"" on tblComputers (ComputerName);"
                    .ExecuteNonQuery()

                End With
            Else
                ErrorLine = 240
                Throw New Exception("SQLCommand is Nothing")
            End If
            ErrorLine = 250
            If Not SQLTransaction Is Nothing Then
                SQLTransaction.Commit()
                SQLTransaction.Dispose()
            Else
                ErrorLine = 260
                Throw New Exception("SQLTransaction is Nothing")
            End If
        Catch ex As Exception
            ' Rollback runs only when a transaction was actually started; failures before
            ' BeginTransaction are just logged and rethrown.
            If Not SQLTransaction Is Nothing Then
                SQLTransaction.Rollback()
            End If
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormMain_CreateDB()")
        Finally
            Try
                If FTDbHelper.SQLConnection.State = ConnectionState.Open Then
                    FTDbHelper.SQLConnection.Close()
                End If
            Catch

            End Try
            SQLCommand = Nothing
            SQLTransaction = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The shared connection is closed before the delete because SQLite keeps the file open while
    ''' the connection is open. Any failure returns False instead of throwing, and a missing file
    ''' counts as success.
    ''' </summary>
    Private Function DropDatabase(ByVal DatabasePath As String) As Boolean
        Try
            If File.Exists(DatabasePath) Then
                FTDbHelper.SQLConnection.Close()
                File.Delete(DatabasePath)
            End If
            Return True

        Catch excThrown As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Closes the shared connection if it is open and then sets it to Nothing, so InitDB must run
    ''' again before any database helper can be used.
    ''' </summary>
    Public Sub CloseDB()
        If Not FTDbHelper.SQLConnection Is Nothing Then
            If FTDbHelper.SQLConnection.State = ConnectionState.Open Then
                FTDbHelper.SQLConnection.Close()
            End If
        End If
        FTDbHelper.SQLConnection = Nothing
    End Sub

#End Region

#Region "Helper Functions for Version read/write"

    ''' <summary>
    ''' Falls back to the executing assembly when there is no entry assembly, as happens when the
    ''' code is loaded from an unmanaged host. It returns the full four-part version string.
    ''' </summary>
    Public ReadOnly Property AssemblyVersion() As String
        Get
            Dim _Assembly As Assembly = Assembly.GetEntryAssembly()

            If _Assembly Is Nothing Then _Assembly = Assembly.GetExecutingAssembly()

            Return _Assembly.GetName().Version.ToString()

        End Get

    End Property


    ''' <summary>
    ''' Builds a new filter object from the saved settings for the given data type. Calendar,
    ''' journal and mail filters take private, age (month count) and category options; contacts take
    ''' only private and category options; tasks take a completed-items option instead of an age.
    ''' Unknown types and exceptions return Nothing.
    ''' </summary>
    Public Function GetFilterSettings(ByVal DefaultItemType As Integer)
        Try
            Select Case DefaultItemType
                Case FTOutlookDataType.outlook_items_calendar
                    Dim FilterSettings As FTAppointmentsFilter = Nothing
                    With SettingsCalendarFilter.Default
                        FilterSettings = New FTAppointmentsFilter(.ExcludePrivateItems, .ExcludeOldItems, .ExludedItemsMonthCount, .ExludeCategories, .ExcludedCategories)
                    End With
                    Return FilterSettings
                Case FTOutlookDataType.outlook_items_contacts
                    Dim FilterSettings As FTContactsFilter = Nothing
                    With SettingsContactFilter.Default
                        FilterSettings = New FTContactsFilter(.ExcludePrivateItems, .ExludeCategories, .ExcludedCategories)
                    End With
                    Return FilterSettings
                Case FTOutlookDataType.outlook_items_tasks
                    Dim FilterSettings As FTTasksFilter = Nothing
                    With SettingsTaskFilter.Default
                        FilterSettings = New FTTasksFilter(.ExcludePrivateItems, .ExcludeCompleted, .ExludeCategories, .ExcludedCategories)
                    End With
                    Return FilterSettings
                Case FTOutlookDataType.outlook_items_journal
                    Dim FilterSettings As FTJournalFilter = Nothing
                    With SettingsJournalFilter.Default
                        FilterSettings = New FTJournalFilter(.ExcludePrivateItems, .ExcludeOldItems, .ExludedItemsMonthCount, .ExludeCategories, .ExcludedCategories)
                    End With
                    Return FilterSettings
                Case FTOutlookDataType.outlook_items_mail
                    Dim FilterSettings As FTMailsFilter = Nothing

                    With SettingsEmailFilter.Default
                        FilterSettings = New FTMailsFilter(.ExcludePrivateItems, .ExcludeOldItems, .ExludedItemsMonthCount, .ExludeCategories, .ExcludedCategories)
                    End With
                    Return FilterSettings
                Case Else
                    Return Nothing
            End Select
        Catch excThrown As Exception
            FTLog.Error(excThrown.Message)
            Return Nothing
        End Try
    End Function

#End Region

#Region "COM object"
    ''' <summary>
    ''' Calls Marshal.ReleaseComObject repeatedly until the runtime wrapper's reference count
    ''' reaches zero, so the COM object is fully released however many times it was handed to
    ''' managed code. Because Reference is ByRef, the caller's variable is set to Nothing in all
    ''' cases, and errors are ignored.
    ''' </summary>
    Public Sub ReleaseComObject(ByRef Reference As Object)
        Try

            If Reference Is Nothing Then Exit Sub

            If System.Runtime.InteropServices.Marshal.IsComObject(Reference) Then
                While (System.Runtime.InteropServices.Marshal.ReleaseComObject(Reference) > 0)
                End While
            End If
        Catch
        Finally
            Reference = Nothing
        End Try
    End Sub
#End Region


#Region "Drive Functions"


    ''' <summary>
    ''' Returns an empty string for every folder type.
    ''' </summary>
    Public Function GetCustomFolderPath(ByVal DataType As FTFileSyncFolders.FTSpecialFolders) As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns False when the active drive has no letter or its root directory is not found. If
    ''' ActiveDrive is Nothing, the exception is logged and the function falls through to its
    ''' default return, False.
    ''' </summary>
    Public Function IsDriveExists() As Boolean
        Try
            If String.IsNullOrEmpty(ActiveDrive.DriveLetter) Then Return False
            If Not Directory.Exists(ActiveDrive.DriveLetter) Then Return False
            Return True
        Catch excThrown As Exception
            FTLog.Error(excThrown.Message)
        End Try
    End Function


#End Region

#Region "Try release memory"

    ''' <summary>
    ''' Collect followed by WaitForPendingFinalizers lets finalizers run before the call returns,
    ''' including those that release COM objects. Flags is not used, and any exception is ignored.
    ''' </summary>
    Public Sub CallGarbageCollection(Optional ByVal Flags As Integer = 0)
        Try
            If NoGC Then
                GC.Collect()
                GC.WaitForPendingFinalizers()
            End If
        Catch : End Try

    End Sub
#End Region

End Module
