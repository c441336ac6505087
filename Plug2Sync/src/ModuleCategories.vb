' Fills a checked list box with the category names defined in Outlook and checks the ones listed
' in the settings' excluded categories. The Outlook version picks the source. Below version 12 the
' names come from a registry value; from version 12 on they come from a hidden category-list item
' in the default calendar folder, read through a Redemption session. Localized built-in names are
' used when neither source is found. ModuleMains.OutlookVersion is shared state: -1 means unknown
' and is replaced by the major version the session reports. The session and folder are released at
' the end whatever the outcome.
Option Strict Off
Option Explicit On 
Imports System.Runtime.InteropServices
Imports JaldaRel.CustomUI
Imports stdole
Imports Redemption
Imports Microsoft.Win32
Imports System.Xml
Imports JaldaRel.Log


Module ModuleCategories
    ''' <summary>
    ''' Settings is late bound and must expose ExcludedCategories, which is created empty when it is
    ''' Nothing. Names are added without keys, so a name that appears twice in the source is listed
    ''' twice.
    ''' </summary>
    Public Sub FillCategories(ByRef ListBox As System.Windows.Forms.CheckedListBox, ByRef Settings As Object)
        Dim Val() As Byte = Nothing
        Dim CatCol As New Microsoft.VisualBasic.Collection
        Dim av As String = ""
        Dim tmpCnt As Long = 0
        Dim rdoSession As RDOSession = Nothing
        Dim rdoFolder As RDOFolder = Nothing
        Dim HiddenItems As Object = Nothing
        Dim tmpItem As Object = Nothing
        Dim UnicodeItem As String = ""
        Dim FieldValue As Object
        Dim xmlDoc As XmlDocument

        Try

            'Categories in 2007 are part of Configuration Item in the Outlook Folder
            If ModuleMains.OutlookVersion = -1 Or ModuleMains.OutlookVersion >= 12 Then
                rdoSession = New RDOSession
                If rdoSession.LoggedOn = False Then rdoSession.Logon()

                ' The text before the first dot becomes the major version, so 16.0.1234 sets 16. A
                ' session for a version below 12 is closed again, and the registry branch then
                ' runs.
                ModuleMains.OutlookVersion = (rdoSession.OutlookVersion.Substring(0, rdoSession.OutlookVersion.IndexOf(".")))

                If ModuleMains.OutlookVersion < 12 Then
                    If rdoSession.LoggedOn Then
                        rdoSession.Logoff()
                        rdoSession = Nothing
                    End If
                End If
            End If


            If ModuleMains.OutlookVersion < 12 Then
                ' The registry value is read as bytes, and only even positions (0, 2, 4 and so on)
                ' are scanned, each becoming one character. Byte value 59 ends a name, so bytes
                ' 65,0,66,0,59,0 give one two-character name. Text after the last 59 is not added.
                If ModuleMains.ReadRegistryValue(1, "Software\Microsoft\Office\" & ModuleMains.OutlookVersion & ".0\Outlook\Categories", "MasterList", Val) Then
                    Do
                        If Val(tmpCnt) = 59 Then
                            CatCol.Add(av, vbNullString, Nothing, Nothing)
                            av = ""
                        Else
                            av = av & Chr(Val(tmpCnt))
                        End If
                        tmpCnt = tmpCnt + 2
                    Loop Until tmpCnt > UBound(Val)
                Else
                    ' When the registry value cannot be read, twenty localized default names are
                    ' used instead.
                    With CatCol
                        .Add(GetString("ModuleCategories", "CollectionCategories1"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories2"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories3"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories4"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories5"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories6"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories7"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories8"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories9"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories10"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories11"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories12"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories13"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories14"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories15"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories16"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories17"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories18"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories19"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories20"), Nothing, Nothing, Nothing)
                    End With
                End If
            Else
                ' Takes the first hidden item in the calendar folder whose message class is the
                ' category list configuration.
                rdoFolder = rdoSession.GetDefaultFolder(rdoDefaultFolders.olFolderCalendar)
                For Each tmpItem In rdoFolder.HiddenItems
                    If tmpItem.MessageClass.Equals("IPM.Configuration.CategoryList") = True Then
                        HiddenItems = tmpItem
                        Exit For
                    End If
                Next
                If HiddenItems IsNot Nothing Then
                    ' The field arrives as an array of objects, and each element is converted to a
                    ' byte. A value outside 0 to 255 throws and ends the method through the outer
                    ' Catch, before the list box is cleared.
                    FieldValue = HiddenItems.Fields(&H7C080102)

                    If FieldValue.Length > 0 Then
                        ' The category list is XML in UTF-8.
                        Dim Utf8Decoder As New System.Text.UTF8Encoding
                        Dim valueArray As Array = FieldValue
                        Dim byteArray() As Byte = Array.ConvertAll(Of Object, Byte)(valueArray, New Converter(Of Object, Byte)(AddressOf ModuleCategories.ObjectToByte))
                        UnicodeItem = Utf8Decoder.GetString(byteArray)
                    Else
                        UnicodeItem = ""
                    End If
                    If UnicodeItem <> "" Then
                        xmlDoc = New XmlDocument
                        xmlDoc.XmlResolver = Nothing
                        xmlDoc.LoadXml(UnicodeItem)
                        ' Every node named category adds its name attribute, in document order.
                        Dim categoriesReader As New Xml.XmlNodeReader(xmlDoc)
                        While categoriesReader.Read()
                            If categoriesReader.Name = "category" Then
                                CatCol.Add(categoriesReader.GetAttribute("name"), Nothing, Nothing, Nothing)
                            End If
                        End While
                    End If
                Else
                    ' When there is no category list item, six localized default names are used.
                    With CatCol
                        .Add(GetString("ModuleCategories", "CollectionCategories21"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories22"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories23"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories24"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories25"), Nothing, Nothing, Nothing)
                        .Add(GetString("ModuleCategories", "CollectionCategories26"), Nothing, Nothing, Nothing)
                    End With

                End If
                If rdoSession.LoggedOn Then
                    rdoSession.Logoff()
                End If
                xmlDoc = Nothing
                FieldValue = Nothing
                rdoSession = Nothing
                rdoFolder = Nothing
                HiddenItems = Nothing
            End If

            ListBox.Items.Clear()
            For Each av In CatCol
                ' A checked entry means the category is excluded, so names found in
                ' ExcludedCategories are added checked.
                If Settings.ExcludedCategories Is Nothing Then Settings.ExcludedCategories = New System.Collections.Specialized.StringCollection
                If Settings.ExcludedCategories.Contains(av) Then 'Reversed Logic!!
                    ListBox.Items.Add(av, True)
                Else
                    ListBox.Items.Add(av, False)
                End If
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ' Runs even after an error. It releases the COM wrappers, then forces a garbage
            ' collection and waits for finalizers unless NoGC is set, ignoring any errors there.
            ModuleMains.ReleaseComObject(rdoSession)
            ModuleMains.ReleaseComObject(rdoFolder)
            rdoSession = Nothing
            rdoFolder = Nothing
            Try
                If Not NoGC Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Used by Array.ConvertAll to turn each element of the field value into a byte. CByte throws
    ''' when the value is outside the byte range.
    ''' </summary>
    Public Function ObjectToByte(ByVal obj As Object) As Byte
        Return CByte(obj)
    End Function
    ''' <summary>
    ''' Builds a string with one character per array element, each from Chr of that element's value,
    ''' so an array with upper bound 4 gives a five-character string.
    ''' </summary>
    Private Function Decode(ByVal arr As Object) As String
        Dim x As Long
        Decode = ""

        Decode = Space(UBound(arr) + 1)

        For x = 0 To UBound(arr)
            Mid(Decode, x + 1, 1) = Chr(arr(x))
        Next x
    End Function
End Module
