Imports System.Collections.Generic

''' <summary>
''' A neutral .resx file and its translations
''' </summary>
Public Class ResourceFileLanguageRef

    Public ReadOnly NeutralLanguageResX As ResourceFileStruct
    ''' <summary>Keyed by culture code, such as "de" or "de-CH"</summary>
    Public ReadOnly TranslatedLanguagesResX As New Dictionary(Of String, ResourceFileStruct)

    Public Sub New(ByVal NeutralLanguageResX As ResourceFileStruct)
        Me.NeutralLanguageResX = NeutralLanguageResX
    End Sub

End Class
