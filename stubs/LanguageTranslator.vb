' Stand-in for the language translator component. InitializeEnvironment reads the folder of the
' language files from the registry value RegistryKey under HKEY_LOCAL_MACHINE\RegistryPath and
' loads LanguageFile from it: one translation a line, "TYPE<tab>English text<tab>translation".
' TranslateText answers a translation, or else the text itself and notes it in MissingWordsFile.
Imports System.Collections.Generic
Imports System.IO
Imports Microsoft.Win32

Namespace ArcLanguageTranslator

    Public Class ArcTranslatorClass
        Public Property LanguageFile As String
        Public Property MissingWordsFile As String
        Public Property RegistryKey As String
        Public Property RegistryPath As String
        Public Property DebugMessages As Boolean
        Public Property UpperCaseUntranslated As Boolean

        Private folder As String
        Private ReadOnly translations As New Dictionary(Of String, String)
        Private ReadOnly missing As New HashSet(Of String)

        Public Sub InitializeEnvironment()
            Using key As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey(RegistryPath)
                If key Is Nothing OrElse key.GetValue(RegistryKey) Is Nothing Then
                    Throw New InvalidOperationException("No language folder is registered at HKEY_LOCAL_MACHINE\" & RegistryPath)
                End If
                folder = CStr(key.GetValue(RegistryKey))
            End Using
            For Each line As String In File.ReadAllLines(Path.Combine(folder, LanguageFile))
                Dim parts As String() = line.Split(ControlChars.Tab)
                If parts.Length = 3 Then translations(parts(0) & ControlChars.Tab & parts(1)) = parts(2)
            Next
            Dim missingPath As String = Path.Combine(folder, MissingWordsFile)
            If File.Exists(missingPath) Then missing.UnionWith(File.ReadAllLines(missingPath))
        End Sub

        Public Function TranslateText(ByVal wordType As String, ByVal text As String) As String
            Dim entry As String = wordType & ControlChars.Tab & text
            If translations.ContainsKey(entry) Then Return translations(entry)
            If missing.Add(entry) Then File.AppendAllText(Path.Combine(folder, MissingWordsFile), entry & Environment.NewLine)
            If UpperCaseUntranslated Then Return text.ToUpper()
            Return text
        End Function
    End Class

End Namespace
