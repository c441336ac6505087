' Stores application settings for the .NET settings framework in an XML file of its own. Every
' read and write goes through SettingsXML. That property builds the file path from
' GetAppSettingsPath and GetAppSettingsFilename, and it reloads the cached document whenever the
' path differs from the one last loaded, so a change of drive ID switches to another file.
' GetPropertyValues reads each property as element text. SetPropertyValues writes each value into
' the cached document and then saves it to the current path. The subclasses change only the file
' name, so all providers share one folder.
Option Strict On
Imports System.Configuration
Imports System.Xml
Imports JaldaRel.Log

Public Class FTSettingsProvider
    Inherits SettingsProvider

    ''' <summary>
    ''' Name of the document's root element, and also of the folder beside the executable that is
    ''' used in portable mode.
    ''' </summary>
    Private Const SETTINGSROOT As String = "Settings"
    ''' <summary>
    ''' SettingsXML compares the current path with m_SettingsFile to decide whether the cached
    ''' document must be reloaded.
    ''' </summary>
    Private m_SettingsXML As XmlDocument = Nothing
    Private m_SettingsFile As String = Nothing

    ''' <summary>
    ''' The name passed in is ignored, and the provider is registered under ApplicationName instead.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal name As String, ByVal col As Specialized.NameValueCollection)
        MyBase.Initialize(ApplicationName, col)
    End Sub
    ''' <summary>
    ''' Taken from the product name when it is not blank, otherwise from the executable's file name
    ''' without its extension, so C:\Apps\Tool.exe gives Tool. Errors are logged and give an empty
    ''' name, and assignments are ignored.
    ''' </summary>
    Public Overrides Property ApplicationName() As String
        Get
            Try
                If Application.ProductName.Trim.Length > 0 Then
                    Return Application.ProductName
                Else
                    Dim FI As New IO.FileInfo(Application.ExecutablePath)
                    Return FI.Name.Substring(0, FI.Name.Length - FI.Extension.Length)
                End If
            Catch ex As Exception
                FTLog.Error(ex.Message)
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            'Don"t do anything in set
        End Set
    End Property

    ''' <summary>
    ''' Builds the folder that holds the settings file: a Settings folder beside the executable in
    ''' portable mode, otherwise a fixed subfolder of the user's roaming application data folder.
    ''' The active drive's ID is appended as a further subfolder when it is not empty, or
    ''' LastDriveID when there is no active drive, so each drive keeps separate settings. The folder
    ''' is created if it is missing. On failure the error is logged and an empty string is returned,
    ''' and Path.Combine then yields the bare file name.
    ''' </summary>
    Public Overridable Function GetAppSettingsPath() As String
        Dim di As IO.DirectoryInfo

        Try
            Dim settingsPath As String = ""

            If My.Settings.IsPortable Then
                settingsPath = IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), SETTINGSROOT)
            Else
                settingsPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\braveBex\Plug2Sync\Settings"
            End If

            Dim driveID As String = ""
            If ActiveDrive IsNot Nothing Then
                driveID = ActiveDrive.DrivePlug2SyncID
            Else
                driveID = LastDriveID
            End If
            If Not String.IsNullOrEmpty(driveID) Then
                settingsPath = IO.Path.Combine(settingsPath, driveID)
            End If

            di = New IO.DirectoryInfo(settingsPath)
            If Not di.Exists Then di.Create()

            Return di.FullName
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Subclasses override this so that several providers keep separate files in the same folder.
    ''' </summary>
    Public Overridable Function GetAppSettingsFilename() As String
        Return "Universal.config"
    End Function

    ''' <summary>
    ''' Every value is written into the cached document first, and the whole document is then saved
    ''' once. A value that SetValue fails to write is logged there, and the loop goes on with the
    ''' rest.
    ''' </summary>
    Public Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal propvals As SettingsPropertyValueCollection)
        Try
            For Each SetProp As SettingsPropertyValue In propvals
                SetValue(SetProp)
            Next
            ' A failed save is logged, and the values stay only in the cached document.
            Try
                ' Path and document are looked up again at save time, so the save goes to the
                ' folder of whichever drive is current at this moment.
                SettingsXML.Save(IO.Path.Combine(GetAppSettingsPath, GetAppSettingsFilename))
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each property gets its stored text as SerializedValue, which the framework deserializes
    ''' later, and is marked not dirty because it matches the file. If an error stops the loop, the
    ''' properties read so far are returned.
    ''' </summary>
    Public Overrides Function GetPropertyValues(ByVal context As SettingsContext, ByVal props As SettingsPropertyCollection) As SettingsPropertyValueCollection
        Dim ReturnValues As New SettingsPropertyValueCollection
        Dim newValue As SettingsPropertyValue

        Try
            For Each prop As SettingsProperty In props
                newValue = New SettingsPropertyValue(prop)
                newValue.IsDirty = False
                newValue.SerializedValue = GetValue(prop)
                ReturnValues.Add(newValue)
            Next
            Return ReturnValues
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Return ReturnValues
        End Try
    End Function

    ''' <summary>
    ''' Loaded again whenever the settings file path changes, so after a drive change the new
    ''' drive's own content is used and saved into its folder.
    ''' </summary>
    Private ReadOnly Property SettingsXML() As XmlDocument
        Get
            ' The path is recomputed on every access because the drive ID behind it can change
            ' between calls. The comparison ignores case, so two paths that differ only in letter
            ' case count as the same file.
            Dim settingsFile As String = IO.Path.Combine(GetAppSettingsPath, GetAppSettingsFilename)
            If m_SettingsXML Is Nothing OrElse Not String.Equals(settingsFile, m_SettingsFile, StringComparison.OrdinalIgnoreCase) Then
                m_SettingsFile = settingsFile
                m_SettingsXML = New XmlDocument
                ' With no resolver, the document fetches no external DTDs or entities while it
                ' loads.
                m_SettingsXML.XmlResolver = Nothing
                Try
                    ' If the file is missing or fails to load, a fresh document with a declaration
                    ' and an empty root takes its place. Reads then fall back to defaults, and the
                    ' next save overwrites the file.
                    If IO.File.Exists(settingsFile) Then
                        m_SettingsXML.Load(settingsFile)
                    Else
                        CreateNewDocument()
                    End If
                Catch ex As Exception
                    CreateNewDocument()
                End Try
            End If
            Return m_SettingsXML
        End Get
    End Property

    ''' <summary>
    ''' Adds a UTF-8 declaration and an empty Settings root to m_SettingsXML, which SettingsXML has
    ''' just replaced with a new document. Errors here are ignored.
    ''' </summary>
    Private Sub CreateNewDocument()
        Try
            Dim dec As XmlDeclaration = m_SettingsXML.CreateXmlDeclaration("1.0", "utf-8", String.Empty)
            m_SettingsXML.AppendChild(dec)
            Dim oParentNode As XmlNode = m_SettingsXML.CreateNode(XmlNodeType.Element, SETTINGSROOT, "")
            m_SettingsXML.AppendChild(oParentNode)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Roaming settings are looked up as Settings/Name, and all others under a node named after the
    ''' computer, such as Settings/PC1/Width on a computer named PC1. A missing node gives the
    ''' property's default value as text, or an empty string when there is no default. An error
    ''' returns the empty string.
    ''' </summary>
    Private Function GetValue(ByVal setting As SettingsProperty) As String
        Dim node As XmlNode
        Dim returnValue As String = ""

        Try
            If IsRoaming(setting) Then
                node = SettingsXML.SelectSingleNode(SETTINGSROOT & "/" & setting.Name)
            Else
                node = SettingsXML.SelectSingleNode(SETTINGSROOT & "/" & My.Computer.Name & "/" & setting.Name)
            End If
            If node IsNot Nothing Then
                returnValue = node.InnerText
            Else
                If Not (setting.DefaultValue Is Nothing) Then
                    returnValue = setting.DefaultValue.ToString
                Else
                    returnValue = ""
                End If
            End If
        Catch ex As Exception
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Writes to the same path that GetValue reads. When an element already exists there, only its
    ''' text is updated. Otherwise a new element is created, directly under the root for roaming
    ''' settings or under the computer node, which is itself created first when absent.
    ''' </summary>
    Private Sub SetValue(ByVal propVal As SettingsPropertyValue)
        Dim compElement As XmlElement
        Dim userElement As XmlElement

        Try
            If IsRoaming(propVal.Property) Then
                userElement = CType(SettingsXML.SelectSingleNode(SETTINGSROOT & "/" & propVal.Name), XmlElement)
            Else
                userElement = CType(SettingsXML.SelectSingleNode(SETTINGSROOT & "/" & My.Computer.Name & "/" & propVal.Name), XmlElement)
            End If
        Catch ex As Exception
            userElement = Nothing
        End Try

        Try
            If userElement IsNot Nothing Then
                ' A SerializedValue of Nothing throws here and is only logged, so the stored text
                ' stays as it was.
                userElement.InnerText = propVal.SerializedValue.ToString
            Else
                If IsRoaming(propVal.Property) Then
                    userElement = SettingsXML.CreateElement(propVal.Name)
                    userElement.InnerText = propVal.SerializedValue.ToString
                    SettingsXML.SelectSingleNode(SETTINGSROOT).AppendChild(userElement)
                Else
                    Try
                        ' SelectSingleNode returns Nothing when there is no computer node, and the
                        ' check below handles that case. The Catch handles a node of that name
                        ' that is not an element.
                        compElement = CType(SettingsXML.SelectSingleNode(SETTINGSROOT & "/" & My.Computer.Name), XmlElement)
                    Catch ex As Exception
                        compElement = SettingsXML.CreateElement(My.Computer.Name)
                        SettingsXML.SelectSingleNode(SETTINGSROOT).AppendChild(compElement)
                    End Try
                    If compElement Is Nothing Then
                        compElement = SettingsXML.CreateElement(My.Computer.Name)
                        SettingsXML.SelectSingleNode(SETTINGSROOT).AppendChild(compElement)
                    End If
                    userElement = SettingsXML.CreateElement(propVal.Name)
                    userElement.InnerText = propVal.SerializedValue.ToString
                    compElement.AppendChild(userElement)
                End If
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True for a property carrying any kind of SettingsManageabilityAttribute, and False
    ''' otherwise or on error. That result alone decides whether the value sits directly under the
    ''' root or under the computer node.
    ''' </summary>
    Private Function IsRoaming(ByVal prop As SettingsProperty) As Boolean
        'Determine if the setting is marked as Roaming
        Dim d As DictionaryEntry
        Dim a As Attribute
        Try
            For Each d In prop.Attributes
                a = DirectCast(d.Value, Attribute)
                If TypeOf (a) Is SettingsManageabilityAttribute Then
                    Return True
                End If
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
        Return False
    End Function
End Class

''' <summary>
''' Keeps task settings in Tasks.config in the same per-drive folder. The public parameterless
''' constructor lets the settings framework create the provider from its type.
''' </summary>
Public Class FTTaskSettingsProvider
	Inherits FTSettingsProvider
    Public Sub New()
    End Sub


    Public Overrides Function GetAppSettingsFilename() As String
        Return "Tasks.config"
    End Function

End Class

''' <summary>
''' Uses the same Universal.config name as the base class, as a concrete provider type with a
''' parameterless constructor.
''' </summary>
Public Class FTUniversalSettingsProvider
    Inherits FTSettingsProvider
    Public Sub New()
    End Sub


    Public Overrides Function GetAppSettingsFilename() As String
        Return "Universal.config"
    End Function

End Class
