Imports System.Collections.Generic

''' <summary>
''' One .resx file: its string entries, and the rest of the file kept as it was read
''' </summary>
Public Class ResourceFileStruct

    Public ReadOnly FileName As String
    ''' <summary>The string entries, name to value</summary>
    Public ReadOnly Strings As New SortedDictionary(Of String, String)
    Private ReadOnly _Document As XDocument

    Public Sub New(ByVal FileName As String, ByVal Language As String)
        Me.FileName = FileName
        If System.IO.File.Exists(FileName) Then
            _Document = XDocument.Load(FileName)
        Else
            _Document = <?xml version="1.0" encoding="utf-8"?>
                        <root>
                            <resheader name="resmimetype"><value>text/microsoft-resx</value></resheader>
                            <resheader name="version"><value>2.0</value></resheader>
                            <resheader name="reader"><value>System.Resources.ResXResourceReader, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
                            <resheader name="writer"><value>System.Resources.ResXResourceWriter, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
                        </root>
        End If
        For Each Data As XElement In StringEntries()
            Strings(Data.@name) = Data.<value>.Value
        Next
    End Sub

    ''' <summary>Entries without a type or mime type hold strings; images and other objects have one</summary>
    Private Function StringEntries() As IEnumerable(Of XElement)
        Return From Data In _Document.Root.<data> Where Data.@type Is Nothing AndAlso Data.@mimetype Is Nothing
    End Function

    ''' <summary>The tree node's text: "Strings" for "Strings.resx"</summary>
    Public ReadOnly Property ResourceName() As String
        Get
            Return System.IO.Path.GetFileNameWithoutExtension(FileName)
        End Get
    End Property

    ''' <summary>
    ''' Writes the strings into the file, creating it when new. Other entries stay as they were read.
    ''' </summary>
    Public Sub WriteResX()
        For Each Entry As KeyValuePair(Of String, String) In Strings
            Dim Data As XElement = StringEntries().FirstOrDefault(Function(D) D.@name = Entry.Key)
            If Data Is Nothing Then
                Data = <data name=<%= Entry.Key %> xml:space="preserve"><value/></data>
                _Document.Root.Add(Data)
            End If
            Data.<value>.Value = Entry.Value
        Next
        _Document.Save(FileName)
    End Sub

    ''' <summary>
    ''' Two-letter language code to its English name: "de" to "German"
    ''' </summary>
    Public Shared Function GetLanguageLookup() As SortedDictionary(Of String, String)
        Dim Lookup As New SortedDictionary(Of String, String)
        For Each Culture As System.Globalization.CultureInfo In System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.NeutralCultures)
            If Culture.Name.Length = 2 Then
                Lookup(Culture.Name) = Culture.EnglishName
            End If
        Next
        Return Lookup
    End Function

End Class
