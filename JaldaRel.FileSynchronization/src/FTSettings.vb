Imports System.Data.SQLite
Imports JaldaRel.Log

Public Module FTSettings

#Region " Data Members "
    ''' <summary>
    ''' Callers must assign this before calling GetIgnoredFoldersCollection, which opens the
    ''' connection when needed and closes it on the way out, so it ends up closed even if it was
    ''' open before the call.
    ''' </summary>
    Public SQLConnection As SQLiteConnection
#End Region

#Region " Public functions "
    ''' <summary>
    ''' Each ignored folder path is stored with itself as its key, so callers can test a path with
    ''' Contains; any failure is logged and rethrown, and no partial result is returned.
    ''' </summary>
    Public Function GetIgnoredFoldersCollection() As Collection
        Dim objGetIgnoredFoldersCommand As SQLiteCommand = New SQLiteCommand
        Dim objIgnoredFoldersCollection As Collection = New Collection
        Dim objGetIgnoredFoldersResult As SQLiteDataReader

        Try
            'Apre la connessione al database dei settings
            If Not SQLConnection Is Nothing Then
                ' Opening only when not already open avoids an exception from opening an open
                ' connection.
                If SQLConnection.State <> ConnectionState.Open Then
                    SQLConnection.Open()
                End If
100:            objGetIgnoredFoldersCommand = SQLConnection.CreateCommand
            Else : Throw New Exception("SQLConnection Is Nothing")
            End If
            'Legge tutte le cartelle che vanno ignorate
            If Not objGetIgnoredFoldersCommand Is Nothing Then
220:            objGetIgnoredFoldersCommand.CommandText = "SELECT DISTINCT FullPath FROM tblIgnoredFolders"
230:            objGetIgnoredFoldersResult = objGetIgnoredFoldersCommand.ExecuteReader
235:            objGetIgnoredFoldersCommand.Dispose()
                'Crea la collezione delle cartelle che vanno ignorate
            Else : Throw New Exception("SQLCommand Is Nothing")
            End If
            ' A reader that came back as Nothing is reported through the same log-and-rethrow path
            ' as the other failures.
            If Not objGetIgnoredFoldersResult Is Nothing Then
240:            With objGetIgnoredFoldersResult
                    While .Read()
                        ' Collection keys compare without regard to case, so two paths that differ
                        ' only in case count as one entry even though SELECT DISTINCT returns
                        ' both; this check keeps Add from throwing on the second.
                        If Not objIgnoredFoldersCollection.Contains(.GetString(0)) Then
                            objIgnoredFoldersCollection.Add(.GetString(0), .GetString(0))
                        End If
                    End While
                    .Close()
                End With
            Else : Throw New Exception("SQLReader Is Nothing")
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
            ' Throw without an argument keeps the original stack trace, and the Finally block
            ' still closes the connection first.
            Throw
        Finally
            Try
                ' If SQLConnection is Nothing, this line throws; the empty Catch swallows that so
                ' the original exception still reaches the caller.
                If SQLConnection.State = ConnectionState.Open Then
                    SQLConnection.Close()
                End If
            Catch
            End Try
            objGetIgnoredFoldersResult = Nothing
            objGetIgnoredFoldersCommand = Nothing
        End Try

        ' An empty table gives an empty collection, not Nothing.
        Return objIgnoredFoldersCollection
    End Function
#End Region

End Module

#Region " MySettings "
Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized wraps the single shared instance so that reading and writing its settings
        ''' is thread-safe.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            ' Settings are written only when the application is set to save them on exit.
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                   ' Checking the flag again inside the lock means the Shutdown handler is
                   ' attached only once, even when several threads read Default for the first time
                   ' together.
                   If Not addedHandler Then
                        SyncLock addedHandlerLockObject
                            If Not addedHandler Then
                                AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                                addedHandler = True
                            End If
                        End SyncLock
                    End If
#End If
                Return defaultInstance
            End Get
        End Property
    End Class
End Namespace

#End Region
