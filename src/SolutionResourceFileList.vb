Imports System.Collections.Generic

''' <summary>
''' All neutral .resx files below a root folder, each with the translations found beside it
''' </summary>
Public Class SolutionResourceFileList

    Public ReadOnly RootDir As String
    ''' <summary>Keyed by the path relative to RootDir, starting with the directory separator</summary>
    Public ReadOnly NeutralResXlist As New SortedDictionary(Of String, ResourceFileLanguageRef)

    Public Sub New(ByVal RootDir As String)
        Me.RootDir = New System.IO.DirectoryInfo(RootDir).FullName
        Dim Translations As New List(Of String)
        For Each FileName As String In System.IO.Directory.GetFiles(Me.RootDir, "*.resx", System.IO.SearchOption.AllDirectories)
            If IsCultureName(GetLanguage(FileName)) Then
                Translations.Add(FileName)
            Else
                NeutralResXlist.Add(FileName.Substring(Me.RootDir.Length), New ResourceFileLanguageRef(New ResourceFileStruct(FileName, "")))
            End If
        Next
        ' "Strings.de.resx" belongs to "Strings.resx" in the same folder.
        For Each FileName As String In Translations
            Dim Language As String = GetLanguage(FileName)
            Dim NeutralKey As String = FileName.Substring(Me.RootDir.Length).Replace("." & Language & ".resx", ".resx")
            If NeutralResXlist.ContainsKey(NeutralKey) Then
                NeutralResXlist(NeutralKey).TranslatedLanguagesResX(Language) = New ResourceFileStruct(FileName, Language)
            End If
        Next
    End Sub

    ''' <summary>The part between the last two dots: "de" for "Strings.de.resx"</summary>
    Private Shared Function GetLanguage(ByVal FileName As String) As String
        Return System.IO.Path.GetExtension(System.IO.Path.GetFileNameWithoutExtension(FileName)).TrimStart("."c)
    End Function

    ''' <summary>Every culture name, read once; the invariant culture's empty name is left out, so a file without a language part is neutral</summary>
    Private Shared ReadOnly CultureNames As New HashSet(Of String)((From Culture In System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.AllCultures)
                                                                     Where Culture.Name <> "" Select Culture.Name), StringComparer.OrdinalIgnoreCase)

    Private Shared Function IsCultureName(ByVal Name As String) As Boolean
        Return CultureNames.Contains(Name)
    End Function

End Class
