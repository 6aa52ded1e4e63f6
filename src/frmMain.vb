' Lets a user browse the neutral-language .resx files under a chosen project root, edit their
' translations per language in a grid, save or reload those edits as a project XML file, and write
' them back into per-language .resx files. Reload rebuilds everything from the root path in
' lblProjectRootPath: a new SolutionResourceFileList, a tree of directory and resource nodes whose
' Tag holds each ResourceFileLanguageRef, and the set of languages in _UsedLanguages, which
' decides the grid's language columns. Selecting a resource node fills the grid from its ref.
' Every cell change, whether typed, copied from the neutral text or fetched from the translation
' service, ends in SetTranslation, which updates the in-memory ResourceFileStruct. Nothing reaches
' the .resx files until btnApplyToResX writes each translated file.
Imports System.Collections.Generic

Public Class frmMain

    ''' <summary>
    ''' Rebuilt by each Reload; its RootDir prefixed to a NeutralResXlist key gives the resource's
    ''' full path, and SaveProjectXML stores that root as RootPath.
    ''' </summary>
    Private _ResourceList As SolutionResourceFileList
    ''' <summary>
    ''' Maps language code to display name; being sorted, it makes ResetGrid add columns in code
    ''' order. The menu handlers read and change it to show, add and remove languages.
    ''' </summary>
    Private _UsedLanguages As New SortedDictionary(Of String, String)

    Private Sub btnOpenProjectRoot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenProjectRoot.Click
        If dlgSelectFolder.ShowDialog() = Windows.Forms.DialogResult.OK Then
            lblProjectRootPath.Text = dlgSelectFolder.SelectedPath
            Reload()
        End If
    End Sub

    Private Sub btnReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReload.Click
        Reload()
    End Sub

    ''' <summary>
    ''' The tree and language set are cleared first because AddDirectoryAsTreeNode reuses nodes it
    ''' finds by path and would otherwise mix in nodes from the previous root. Only LoadProjectXML
    ''' passes ProjectXML.
    ''' </summary>
    Private Sub Reload(Optional ByVal ProjectXML As XElement = Nothing)
        tvStructure.Nodes.Clear()
        _UsedLanguages.Clear()
        _ResourceList = New SolutionResourceFileList(lblProjectRootPath.Text)
        If ProjectXML IsNot Nothing Then
            ' Saved translations go back in before the languages are gathered below
            For Each Saved As XElement In ProjectXML.<String>
                SetTranslation(_ResourceList.NeutralResXlist(Saved.@Resource), Saved.@Language, Saved.@Key, Saved.Value)
            Next
        End If
        Dim Res_Ref As KeyValuePair(Of String, ResourceFileLanguageRef)
        For Each Res_Ref In _ResourceList.NeutralResXlist
            ' Resources with no neutral strings get no node and contribute no languages.
            If Res_Ref.Value.NeutralLanguageResX.Strings.Count > 0 Then
                ' Resource with entries found
                ' Find parent node
                Dim ParentNode As TreeNode = AddDirectoryAsTreeNode(New System.IO.FileInfo(_ResourceList.RootDir & Res_Ref.Key).DirectoryName, _ResourceList.RootDir)

                ' ParentNode is Nothing when the resource sits directly in RootDir, so its node
                ' goes at the top level.
                Dim TreeNodeCollection As TreeNodeCollection = If(ParentNode Is Nothing, tvStructure.Nodes, ParentNode.Nodes)
                ' Image index 2 marks a resource node; directory nodes use 0.
                Dim Node As TreeNode = New TreeNode(Res_Ref.Value.NeutralLanguageResX.ResourceName, 2, 2)
                ' AfterSelect and CellEndEdit get back to this resource's strings through the Tag.
                Node.Tag = Res_Ref.Value

                TreeNodeCollection.Add(Node)
                Dim Res_Struct As KeyValuePair(Of String, ResourceFileStruct)
                For Each Res_Struct In Res_Ref.Value.TranslatedLanguagesResX
                    ' Add Language to Used Languages if not already there
                    If Not _UsedLanguages.ContainsKey(Res_Struct.Key) Then
                        ' The display name is looked up by the first two letters of the code, so a
                        ' culture code keeps its full form as the key while taking the name of its
                        ' two-letter language.
                        _UsedLanguages.Add(Res_Struct.Key, ResourceFileStruct.GetLanguageLookup()(Res_Struct.Key.Substring(0, 2)))
                    End If
                Next

            End If
        Next

        ' Runs after the loop so the columns cover every language found under this root.
        ResetGrid()
        ' Apply becomes usable once a root has been loaded and _ResourceList exists.
        btnApplyToResX.Enabled = True
    End Sub

    ''' <summary>
    ''' Finds a node by the fullpath recursively
    ''' </summary>
    Private Function FindNodeByPath(ByVal Path As String, ByVal Nodes As TreeNodeCollection) As TreeNode
        ' Depth-first search comparing TreeNode.FullPath, which joins node texts with the
        ' separator set in frmMain_Load, to a path relative to RootDir such as "A\B"; the first
        ' match wins, and Nothing means no node has that path.
        For Each ExistingNode As TreeNode In Nodes
            If ExistingNode.FullPath = Path Then
                ' Found Node
                Return ExistingNode
            ElseIf ExistingNode.Nodes.Count > 0 Then
                ' search in child 
                Dim SearchResult As TreeNode = FindNodeByPath(Path, ExistingNode.Nodes)
                If SearchResult IsNot Nothing Then
                    ' found!
                    Return SearchResult
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds a directory as a treenode. Adds its parents first if not already in tree. Returns the tree node or nothing if the RootDir was supplied
    ''' </summary>
    ''' <returns>The TreeNode</returns>
    Private Function AddDirectoryAsTreeNode(ByVal DirName As String, ByVal RootDir As String) As TreeNode
        ' Both sides go through DirectoryInfo.FullName so the paths are compared in the same full
        ' form.
        Dim DirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(DirName)
        If DirInfo.FullName = New System.IO.DirectoryInfo(RootDir).FullName Then
            ' RootDir itself has no node
            Return Nothing
        End If
        Dim ParentNodes As TreeNodeCollection
        If DirInfo.Parent.FullName = New System.IO.DirectoryInfo(RootDir).FullName Then
            ' Got RootDir
            ParentNodes = tvStructure.Nodes
        Else
            ' Substring(RootDir.Length + 1) cuts off the root and the separator after it: with
            ' RootDir "C:\Proj" (7 characters) and parent "C:\Proj\A\B", it starts at index 8 and
            ' gives "A\B", the FullPath the parent's node would have.
            Dim ParentNode As TreeNode = FindNodeByPath(DirInfo.Parent.FullName.Substring(RootDir.Length + 1), tvStructure.Nodes)
            If ParentNode Is Nothing Then
                ' Parent not already there, add it recursively
                ParentNodes = AddDirectoryAsTreeNode(DirInfo.Parent.FullName, RootDir).Nodes
            Else
                ParentNodes = ParentNode.Nodes
            End If

        End If
        ' The same directory is reached once per resource file in it, so an existing node is
        ' reused instead of added again.
        Dim RetNode As TreeNode = FindNodeByPath(DirInfo.FullName.Substring(RootDir.Length + 1), tvStructure.Nodes)
        If RetNode Is Nothing Then
            ' Image index 0 marks a directory node.
            RetNode = New TreeNode(DirInfo.Name, 0, 0)
            ParentNodes.Add(RetNode)
        End If
        Return RetNode

    End Function

    ''' <summary>
    ''' The first two columns hold the key and neutral text and are kept; every language column
    ''' after them is dropped and rebuilt from _UsedLanguages. Each column is named by its code so
    ''' FillGrid, CellEndEdit and the menus can map it back to a language, and its header shows the
    ''' upper-cased code above the display name.
    ''' </summary>
    Public Sub ResetGrid()
        dgvTranslationGrid.Rows.Clear()
        While dgvTranslationGrid.Columns.Count > 2
            dgvTranslationGrid.Columns.RemoveAt(dgvTranslationGrid.Columns.Count - 1)
        End While
        Dim Language As KeyValuePair(Of String, String)
        For Each Language In _UsedLanguages
            dgvTranslationGrid.Columns.Add(Language.Key, Language.Key.ToUpper & vbNewLine & Language.Value)
        Next
    End Sub

    Private Sub ClearGrid()
        ' Only rows are removed; language columns stay, unlike in ResetGrid.
        dgvTranslationGrid.Rows.Clear()
    End Sub

    ''' <summary>
    ''' One row per neutral string. Each language column from index 2 onward gets the translation
    ''' for that key, but only if the resource has a file for that language that contains the key;
    ''' otherwise the cell stays empty.
    ''' </summary>
    Private Sub FillGrid(ByVal ResX_Ref As ResourceFileLanguageRef)
        ClearGrid()
        Dim Entry As KeyValuePair(Of String, String)
        For Each Entry In ResX_Ref.NeutralLanguageResX.Strings
            Dim Row As DataGridViewRow = dgvTranslationGrid.Rows(dgvTranslationGrid.Rows.Add())
            Row.Cells(colKey.Index).Value = Entry.Key
            Row.Cells(colNeutralValue.Index).Value = Entry.Value
            For i As Integer = 2 To dgvTranslationGrid.Columns.Count - 1
                If ResX_Ref.TranslatedLanguagesResX.ContainsKey(dgvTranslationGrid.Columns(i).Name) Then
                    Dim Strings As SortedDictionary(Of String, String) = ResX_Ref.TranslatedLanguagesResX(dgvTranslationGrid.Columns(i).Name).Strings
                    If Strings.ContainsKey(Row.Cells(colKey.Index).Value) Then
                        Row.Cells(i).Value = Strings(Row.Cells(colKey.Index).Value)
                    End If
                End If
            Next
        Next
    End Sub

    Private Sub tvStructure_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvStructure.AfterSelect
        ' Directory nodes carry no Tag, so selecting one empties the grid.
        If e.Node IsNot Nothing AndAlso TypeOf (e.Node.Tag) Is ResourceFileLanguageRef Then
            FillGrid(e.Node.Tag)
        Else
            ClearGrid()
        End If

    End Sub


    Private Sub HandleAddLanguageMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        ' sender is a menu item built in frmMain_Load whose Tag holds the language code. The
        ' language only gains a column here; no resource gets a file for it until a cell in that
        ' column is edited, through SetTranslation.
        If _UsedLanguages.ContainsKey(sender.tag) = False Then
            _UsedLanguages.Add(sender.tag, ResourceFileStruct.GetLanguageLookup()(sender.tag))
        End If


        If Not dgvTranslationGrid.Columns.Contains(sender.tag) Then
            ' Unlike ResetGrid, this header keeps the code in its original case.
            dgvTranslationGrid.Columns.Add(sender.tag, sender.tag & vbNewLine & ResourceFileStruct.GetLanguageLookup()(sender.tag))
        End If
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' TreeNode.FullPath must match the paths cut from DirectoryInfo.FullName
        tvStructure.PathSeparator = System.IO.Path.DirectorySeparatorChar
        ' Add the languages we support
        For Each lang As KeyValuePair(Of String, String) In ResourceFileStruct.GetLanguageLookup()
            ' Each item carries its code in Tag; mnuMenu_Opening hides the items whose language is
            ' already in use.
            Dim miLanguage As New ToolStripMenuItem(lang.Key & " - " & lang.Value, Nothing, AddressOf HandleAddLanguageMenuItemClick)
            miLanguage.Tag = lang.Key


            miAddLanguage.DropDownItems.Add(miLanguage)
        Next
    End Sub

    Private Sub miRemoveLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRemoveLanguage.Click
        ' The Tag holds the column index stored by mnuMenu_Opening at right-click time. The
        ' language leaves _UsedLanguages and the grid, but translations already entered stay in
        ' the resource structures, and a later Reload shows the column again.
        _UsedLanguages.Remove(dgvTranslationGrid.Columns(miRemoveLanguage.Tag).Name)
        dgvTranslationGrid.Columns.RemoveAt(miRemoveLanguage.Tag)
    End Sub

    Private Sub mnuMenu_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuMenu.Opening
        For Each LangMenu As ToolStripMenuItem In miAddLanguage.DropDownItems
            LangMenu.Visible = Not _UsedLanguages.ContainsKey(LangMenu.Tag)
        Next
        ' Check which language to remove
        Dim mp As Point = dgvTranslationGrid.PointToClient(MousePosition)
        Dim hti As DataGridView.HitTestInfo = dgvTranslationGrid.HitTest(mp.X, mp.Y)
        ' Only columns after the neutral text can be removed; a click outside any column gives
        ' index -1 and disables the item.
        miRemoveLanguage.Enabled = hti.ColumnIndex > colNeutralValue.Index
        If miRemoveLanguage.Enabled Then
            miRemoveLanguage.Tag = hti.ColumnIndex
        End If

        ' deselect others if we right click
        If hti.ColumnIndex >= 0 AndAlso _
           hti.RowIndex >= 0 AndAlso _
           Not dgvTranslationGrid.Rows(hti.RowIndex).Cells(hti.ColumnIndex).Selected Then
            ' Right-clicking an unselected cell makes it the only selection, so copy and translate
            ' act on the clicked cell.
            For Each row As DataGridViewRow In dgvTranslationGrid.Rows
                For Each cell As DataGridViewCell In row.Cells
                    cell.Selected = False
                Next
            Next
            dgvTranslationGrid.Rows(hti.RowIndex).Cells(hti.ColumnIndex).Selected = True
        End If
        ' Check if we have language cells selected to enable the translation
        miTranslateWithGoogle.Enabled = False
        miCopyFromNeutralLanguage.Enabled = False
        ' Both commands need at least one selected language cell. Exit For only leaves the inner
        ' loop, so the remaining rows are still scanned.
        For Each row As DataGridViewRow In dgvTranslationGrid.Rows
            For Each cell As DataGridViewCell In row.Cells
                If cell.ColumnIndex > colNeutralValue.Index AndAlso cell.Selected Then
                    miTranslateWithGoogle.Enabled = True
                    miCopyFromNeutralLanguage.Enabled = True
                    Exit For
                End If
            Next
        Next

    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Answering No cancels closing; edits live only in memory until they are applied or saved.
        If MsgBox(String.Format("Close {0}? All usaved/not applied changes will get lost!", My.Application.Info.Title), MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            e.Cancel = True
        End If
    End Sub

    Private Sub dgvTranslationGrid_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvTranslationGrid.CellEndEdit
        ' Rows exist only after FillGrid ran for a resource node, so the selected node's Tag is
        ' expected to be a ResourceFileLanguageRef. The key comes from the row and the language
        ' from the column's Name.
        Dim Ref As ResourceFileLanguageRef = tvStructure.SelectedNode.Tag
        Dim Key As String = dgvTranslationGrid.Rows(e.RowIndex).Cells(colKey.Index).Value
        Dim Language As String = dgvTranslationGrid.Columns(e.ColumnIndex).Name
        ' A cleared cell holds DBNull, kept as an empty translation
        Dim Translation As String = Convert.ToString(dgvTranslationGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
        SetTranslation(Ref, Language, Key, Translation)
    End Sub

    ''' <summary>
    ''' Called for every grid change and, during Reload, once for each saved String element.
    ''' </summary>
    Private Sub SetTranslation(ByVal Ref As ResourceFileLanguageRef, ByVal Language As String, ByVal Key As String, ByVal Translation As String)
        If Ref.TranslatedLanguagesResX.ContainsKey(Language) = False Then
            Dim FileName As String = Ref.NeutralLanguageResX.FileName
            ' A file is created on first use of the language, named by inserting the code before
            ' the extension: "Form1.resx" with "fr" becomes "Form1.fr.resx", at index Length minus
            ' 5.
            FileName = FileName.Insert(FileName.Length - ".resx".Length, "." & Language)
            Ref.TranslatedLanguagesResX(Language) = New ResourceFileStruct(FileName, Language)
        End If
        ' The dictionary indexer adds a new key or overwrites the existing translation.
        Ref.TranslatedLanguagesResX(Language).Strings(Key) = Translation
    End Sub

    Private Sub miCopyFromNeutralLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miCopyFromNeutralLanguage.Click
        ' Puts each row's neutral text into its selected language cells as it is.
        FillSelectedLanguageCells(Function(NeutralText, Language) NeutralText)
    End Sub

    Private Sub miTranslateWithGoogle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miTranslateWithGoogle.Click
        Try
            ' A failure stops at the cell being filled, and cells done before it keep their new
            ' values. Only web errors that carry a response are caught here.
            FillSelectedLanguageCells(AddressOf TranslateWithGoogle)
        Catch ex As System.Net.WebException When ex.Response IsNot Nothing
            ' The service tells what went wrong in its JSON answer
            MsgBox(New System.IO.StreamReader(ex.Response.GetResponseStream()).ReadToEnd(), MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Sets each selected language cell to GetText(neutral text of its row, language of its column),
    ''' kept as if typed into the cell
    ''' </summary>
    Private Sub FillSelectedLanguageCells(ByVal GetText As Func(Of String, String, String))
        ' SelectedCells can include key and neutral cells, which are skipped. Setting Cell.Value
        ' in code does not raise CellEndEdit, so the handler is called directly to store the value
        ' through SetTranslation.
        For Each Cell As DataGridViewCell In dgvTranslationGrid.SelectedCells
            If Cell.ColumnIndex > colNeutralValue.Index Then
                Cell.Value = GetText(dgvTranslationGrid.Rows(Cell.RowIndex).Cells(colNeutralValue.Index).Value, dgvTranslationGrid.Columns(Cell.ColumnIndex).Name)
                dgvTranslationGrid_CellEndEdit(dgvTranslationGrid, New DataGridViewCellEventArgs(Cell.ColumnIndex, Cell.RowIndex))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Google Cloud Translation basic (v2): the address in the setting GoogleTranslateUrl holds the API key
    ''' </summary>
    Private Function TranslateWithGoogle(ByVal Text As String, ByVal Language As String) As String
        Using Client As New System.Net.WebClient()
            ' UTF-8 decoding keeps non-Latin answers intact.
            Client.Encoding = System.Text.Encoding.UTF8
            ' The setting's address already carries a query string, so parameters are appended
            ' with "&". Both values are escaped, and format=text asks for plain text instead of
            ' HTML. There is one request per cell.
            Dim Json As String = Client.DownloadString(My.Settings.GoogleTranslateUrl & "&q=" & Uri.EscapeDataString(Text) & "&target=" & Uri.EscapeDataString(Language) & "&format=text")
            ' DeserializeObject returns nested dictionaries and arrays; the text is read
            ' late-bound from data.translations[0].translatedText.
            Return New System.Web.Script.Serialization.JavaScriptSerializer().DeserializeObject(Json)("data")("translations")(0)("translatedText")
        End Using
    End Function

    Private Sub btnLoadProjectXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadProjectXML.Click
        ' Load and save share this dialog, so the flag is set each time.
        dlgOpenProjectXML.CheckFileExists = True
        If dlgOpenProjectXML.ShowDialog() = Windows.Forms.DialogResult.OK Then
            LoadProjectXML(dlgOpenProjectXML.FileName)
        End If
    End Sub

    Private Sub btnSaveProjectXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveProjectXML.Click
        ' Saving may name a new file
        dlgOpenProjectXML.CheckFileExists = False
        If dlgOpenProjectXML.ShowDialog() = Windows.Forms.DialogResult.OK Then
            SaveProjectXML(dlgOpenProjectXML.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Writes the project root and every translated string held in memory, edits not yet applied included
    ''' </summary>
    Friend Sub SaveProjectXML(ByVal FileName As String)
        ' Writes one String element per resource, language and key, with Resource holding the
        ' NeutralResXlist key that Reload uses to find the resource again, for example Resource
        ' set to that key, Language "fr", Key "Title" and the text "Titre".
        Dim ProjectXML As XElement = <TranslateResX RootPath=<%= _ResourceList.RootDir %>>
                                         <%= From Ref In _ResourceList.NeutralResXlist, Translation In Ref.Value.TranslatedLanguagesResX, Entry In Translation.Value.Strings
                                             Select <String Resource=<%= Ref.Key %> Language=<%= Translation.Key %> Key=<%= Entry.Key %>><%= Entry.Value %></String> %>
                                     </TranslateResX>
        ProjectXML.Save(FileName)
        My.Settings.LastProjectXML_File = FileName
    End Sub

    ''' <summary>
    ''' Reloads the project root named in the file from disk and puts the saved translations back as edits
    ''' </summary>
    Friend Sub LoadProjectXML(ByVal FileName As String)
        Dim ProjectXML As XElement = XElement.Load(FileName)
        My.Settings.LastProjectXML_File = FileName
        ' The root path comes from the file, so the project reloads from its stored root whatever
        ' was open. Reload rebuilds _ResourceList, so edits made before loading are discarded.
        lblProjectRootPath.Text = ProjectXML.@RootPath
        Reload(ProjectXML)
    End Sub

    Private Sub btnApplyToResX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyToResX.Click
        ' Writes every translated file held in memory, including ones created only by
        ' SetTranslation; neutral files are not written here.
        For Each ResX_Ref As ResourceFileLanguageRef In _ResourceList.NeutralResXlist.Values
            For Each ResX_File As ResourceFileStruct In ResX_Ref.TranslatedLanguagesResX.Values
                ResX_File.WriteResX()
            Next
        Next

    End Sub


End Class
