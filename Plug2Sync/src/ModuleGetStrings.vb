' Reads a localized text entry from a language INI file in the application folder. The language
' code comes from a registry value and picks the German, French or English file. The Win32 profile
' API then fetches the key, and escape sequences in the value are turned into real characters.
Imports JaldaRel.Log
Imports System.Text

Module ModuleGetStrings
    Private Declare Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Int32, ByVal lpFileName As String) As Integer

    Function GetString(ByVal Section As String, ByVal KeyName As String) As String

        Dim i As Integer
        Dim s As StringBuilder = New StringBuilder(256)
        Dim File As String = ""

        Try

            Dim mConfStr As String = String.Empty

            Dim INIFILE As String = "English.ini"

            Dim lCase As Integer = 10

            ' The registry value is tried with a first argument of 0 and, if that read fails, with
            ' 1; if both fail, the code falls back to EN.
            If Not ModuleMains.ReadRegistryValue(0, "Software\braveBex\Plug2Sync", "Lang", mConfStr) Then

                lCase = 20
                If Not ModuleMains.ReadRegistryValue(1, "Software\braveBex\Plug2Sync", "Lang", mConfStr) Then
                    mConfStr = "EN"
                End If

            End If

            ' Any code other than DE or FR, including an empty string, selects the English file.
            Select Case mConfStr
                Case "DE"
                    INIFILE = "German.ini"
                Case "FR"
                    INIFILE = "French.ini"
                Case Else
                    INIFILE = "English.ini"
            End Select

            lCase = 40
            ' A missing localized file falls back to English.ini in the same folder, so the later
            ' existence check fails only when English.ini is absent too.
            If IO.File.Exists(IO.Path.Combine(My.Application.Info.DirectoryPath, INIFILE)) = True Then
                lCase = 50
                File = IO.Path.Combine(My.Application.Info.DirectoryPath, INIFILE)
            Else
                File = IO.Path.Combine(My.Application.Info.DirectoryPath, "English.ini")
                lCase = 90
            End If

            lCase = 100
            If Not IO.File.Exists(File) Then
                Throw New Exception("No language file found!")
            End If

            lCase = 110
            ' The buffer holds 256 characters, so longer values come back cut short; a missing key
            ' yields the default marker text, which makes i positive and is returned as is.
            i = GetPrivateProfileString(Section, KeyName, "<------->", s, s.Capacity, File)

            lCase = 115
            If i > 0 Then
                lCase = 120
                ' Left keeps only the i characters the API wrote, and literal backslash-n pairs
                ' become carriage returns, so Hello\nWorld gives Hello, CR, World.
                GetString = Replace(Left(s.ToString, i), "\n", vbCr, , , vbTextCompare)  'Readme. IMPORTANT: save file in iso 8859-1 !
                lCase = 130
                GetString = Replace(GetString, "\t", " ", , , vbTextCompare)
            Else
                lCase = 140
                GetString = ""
            End If

        Catch ex As Exception

            GetString = ""

            FTLog.Error(ex.Message)

            ' The caller never receives the empty string set above; it gets a new exception
            ' pointing to the log, where the original message was written.
            Throw New Exception("Error have been already logged in ModuleGetStrings_GetString()")

        End Try

    End Function

End Module
