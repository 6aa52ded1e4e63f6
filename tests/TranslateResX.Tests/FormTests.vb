Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO

''' <summary>
''' Drives the real frmMain on a small project folder written to a temporary directory
''' </summary>
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own randomly named folder under the temp directory, so tests
    ''' never share files; Dispose deletes it with everything in it.
    ''' </summary>
    Private ReadOnly _Root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly _Form As New frmMain

    ''' <summary>
    ''' The tree covers the cases under test: Main has two translations, Deep has a region culture
    ''' (de-CH), Main.de.resx holds a mimetype entry that later writes must keep, and Lib/Empty.resx
    ''' has no entries at all. The files must exist before Reload is clicked, because Reload scans
    ''' the folder named by the label.
    ''' </summary>
    Public Sub New()
        WriteResX("Root.resx", "<data name=""Hello""><value>Hello world</value></data>")
        WriteResX("App/Forms/Main.resx", "<data name=""Open""><value>Open the file</value></data><data name=""Save""><value>Save changes</value></data>")
        WriteResX("App/Forms/Main.de.resx", "<data name=""Open""><value>Datei öffnen</value></data><data name=""Icon"" mimetype=""application/x-microsoft.net.object.bytearray.base64""><value>AAEC</value></data>")
        WriteResX("App/Forms/Main.fr.resx", "<data name=""Open""><value>Ouvrir</value></data><data name=""Save""><value>Enregistrer</value></data>")
        WriteResX("App/Forms/Other.resx", "<data name=""Close""><value>Close</value></data>")
        WriteResX("App/Forms/Sub/Deep.resx", "<data name=""Quit""><value>Quit</value></data>")
        WriteResX("App/Forms/Sub/Deep.de-CH.resx", "<data name=""Quit""><value>Beenden</value></data>")
        WriteResX("Lib/Empty.resx", "")
        _Form.Show()
        _Form.lblProjectRootPath.Text = _Root
        _Form.btnReload.PerformClick()
    End Sub

    ''' <summary>
    ''' Writes a minimal .resx with only the resmimetype header and the given data elements. It
    ''' creates the parent folders first, since the names include subfolders such as "App/Forms".
    ''' </summary>
    Private Sub WriteResX(ByVal Name As String, ByVal Entries As String)
        Dim FileName As String = Path.Combine(_Root, Name)
        Directory.CreateDirectory(Path.GetDirectoryName(FileName))
        File.WriteAllText(FileName, "<root><resheader name=""resmimetype""><value>text/microsoft-resx</value></resheader>" & Entries & "</root>")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Form.Dispose()
        Directory.Delete(_Root, True)
    End Sub

    ''' <summary>
    ''' Walks the tree depth first, each parent before its children. It replaces the directory
    ''' separator in FullPath with "/", so the expected lists read the same on any platform.
    ''' </summary>
    Private Function NodePaths(ByVal Nodes As TreeNodeCollection) As List(Of String)
        Dim Paths As New List(Of String)
        For Each Node As TreeNode In Nodes
            Paths.Add(Node.FullPath.Replace(Path.DirectorySeparatorChar, "/"c))
            Paths.AddRange(NodePaths(Node.Nodes))
        Next
        Return Paths
    End Function

    ''' <summary>
    ''' Matches a node by its full path, given with "/" and converted to the directory separator.
    ''' Form lets a second window be searched; the result is Nothing when no node matches.
    ''' </summary>
    Private Function FindNode(ByVal FullPath As String, Optional ByVal Form As frmMain = Nothing) As TreeNode
        Return If(Form, _Form).tvStructure.Nodes.Find("", True).FirstOrDefault(Function(N) N.FullPath = FullPath.Replace("/"c, Path.DirectorySeparatorChar))
    End Function

    ''' <summary>
    ''' Each row becomes its cell values joined by "|" in column order. An empty cell leaves nothing
    ''' between two bars, as in "Open|Open the file|Datei öffnen||Ouvrir", where de-CH is empty.
    ''' </summary>
    Private Function GridRows() As List(Of String)
        Return (From Row As DataGridViewRow In _Form.dgvTranslationGrid.Rows
                Select String.Join("|", From Cell As DataGridViewCell In Row.Cells Select Cell.Value)).ToList()
    End Function

    <Fact>
    Public Sub Reload_ShowsEachFolderOnceAndOneColumnPerLanguage()
        ' The expected tree has no Lib node, so the file without string entries gets none.
        ' Language columns come from every translation under the root, sorted, not only from the
        ' selected resource's translations.
        Assert.Equal({"App", "App/Forms", "App/Forms/Main", "App/Forms/Other", "App/Forms/Sub", "App/Forms/Sub/Deep", "Root"}, NodePaths(_Form.tvStructure.Nodes))
        Assert.Equal({"colKey", "colNeutralValue", "de", "de-CH", "fr"}, From Column As DataGridViewColumn In _Form.dgvTranslationGrid.Columns Select Column.Name)
        Assert.Equal("DE" & vbNewLine & "German", _Form.dgvTranslationGrid.Columns("de").HeaderText)
    End Sub

    <Fact>
    Public Sub SelectingResource_FillsGrid_SelectingFolder_ClearsIt()
        _Form.tvStructure.SelectedNode = FindNode("App/Forms/Main")
        ' Main has no de-CH file, so that column is empty in both rows, and Main.de.resx has no
        ' Save entry.
        Assert.Equal({"Open|Open the file|Datei öffnen||Ouvrir", "Save|Save changes|||Enregistrer"}, GridRows())
        _Form.tvStructure.SelectedNode = FindNode("App/Forms")
        Assert.Empty(GridRows())
    End Sub

    <Fact>
    Public Sub EditedCells_AreWrittenByApplyChanges()
        _Form.tvStructure.SelectedNode = FindNode("App/Forms/Main")
        ' Row 1 is Save, which Main.de.resx lacks, so applying must add a new entry. The de-CH
        ' edit targets a file that does not exist yet.
        EditCell(1, "de", "Speichern")
        EditCell(0, "de-CH", "Öffnen")
        _Form.btnApplyToResX.PerformClick()

        Dim German As XElement = XElement.Load(Path.Combine(_Root, "App/Forms/Main.de.resx"))
        ' The order shows that existing entries stay where they were and the new Save entry is
        ' appended last. The Icon entry keeps its value and, as the next line checks, its
        ' mimetype.
        Assert.Equal({"Open=Datei öffnen", "Icon=AAEC", "Save=Speichern"}, From Data In German.<data> Select Data.@name & "=" & Data.<value>.Value)
        Assert.Equal("application/x-microsoft.net.object.bytearray.base64", German.<data>(1).@mimetype)
        Assert.Equal("Öffnen", ReadString("App/Forms/Main.de-CH.resx", "Open"))
    End Sub

    ''' <summary>
    ''' Edits go through the editing control, as typing would, so the form receives a real cell edit
    ''' rather than a directly set Value.
    ''' </summary>
    Private Sub EditCell(ByVal RowIndex As Integer, ByVal Language As String, ByVal Text As String)
        _Form.dgvTranslationGrid.CurrentCell = _Form.dgvTranslationGrid.Rows(RowIndex).Cells(Language)
        _Form.dgvTranslationGrid.BeginEdit(True)
        _Form.dgvTranslationGrid.EditingControl.Text = Text
        _Form.dgvTranslationGrid.EndEdit()
    End Sub

    <Fact>
    Public Sub AddLanguage_AddsColumn_RemoveLanguage_RemovesOnlyLanguageColumns()
        _Form.tvStructure.SelectedNode = FindNode("App/Forms/Main")
        Dim Spanish As ToolStripItem = AddLanguage("es")
        Assert.True(_Form.dgvTranslationGrid.Columns.Contains("es"))

        ' On the key column, the item for a language already shown is hidden and Remove Language
        ' is disabled. On a language column, Remove becomes enabled.
        OpenMenuOnCell(0, _Form.colKey.Index)
        Assert.False(Spanish.Available)
        Assert.False(_Form.miRemoveLanguage.Enabled)

        OpenMenuOnCell(0, _Form.dgvTranslationGrid.Columns("es").Index)
        Assert.True(_Form.miRemoveLanguage.Enabled)
        _Form.miRemoveLanguage.PerformClick()
        Assert.False(_Form.dgvTranslationGrid.Columns.Contains("es"))
    End Sub

    ''' <summary>Clicks the language in the grid's Add Language menu</summary>
    Private Function AddLanguage(ByVal Language As String) As ToolStripItem
        ' Menu items carry their culture code in Tag; Single fails if none or several items match.
        Dim Item As ToolStripItem = _Form.miAddLanguage.DropDownItems.Cast(Of ToolStripItem)().Single(Function(I) I.Tag = Language)
        Item.PerformClick()
        Return Item
    End Function

    ''' <summary>
    ''' Arguments come in pairs of row index and column name. SelectCells(0, "es", 1, "es", 1, "de")
    ''' selects three cells and opens the menu on row 0's es cell.
    ''' </summary>
    Private Sub SelectCells(ByVal ParamArray RowAndLanguage() As Object)
        _Form.dgvTranslationGrid.ClearSelection()
        For i As Integer = 0 To RowAndLanguage.Length - 1 Step 2
            _Form.dgvTranslationGrid.Rows(RowAndLanguage(i)).Cells(RowAndLanguage(i + 1)).Selected = True
        Next
        OpenMenuOnCell(RowAndLanguage(0), _Form.dgvTranslationGrid.Columns(RowAndLanguage(1)).Index)
    End Sub

    Private Function ReadString(ByVal Name As String, ByVal Key As String) As String
        ' Single throws when the key is missing or duplicated, which fails the test.
        Return XElement.Load(Path.Combine(_Root, Name)).<data>.Single(Function(D) D.@name = Key).<value>.Value
    End Function

    <Fact>
    Public Sub CopyFromNeutralLanguage_FillsSelectedLanguageCells()
        _Form.tvStructure.SelectedNode = FindNode("App/Forms/Main")
        AddLanguage("es")
        SelectCells(0, "es", 1, "es", 1, "de")
        _Form.miCopyFromNeutralLanguage.PerformClick()
        ' Only the selected cells change: es in both rows and de in row 1. Open keeps "Datei
        ' öffnen" because its de cell was not selected.
        Assert.Equal({"Open|Open the file|Datei öffnen||Ouvrir|Open the file", "Save|Save changes|Save changes||Enregistrer|Save changes"}, GridRows())
        _Form.btnApplyToResX.PerformClick()
        Assert.Equal("Save changes", ReadString("App/Forms/Main.es.resx", "Save"))
        Assert.Equal("Save changes", ReadString("App/Forms/Main.de.resx", "Save"))
    End Sub

    <Fact>
    Public Sub TranslateWithGoogle_FillsSelectedCellsFromTheService()
        ' Binding to port 0 lets the system choose a free port; the listener is stopped so the
        ' service started next can bind that port.
        Dim FreePort As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        FreePort.Start()
        Dim Port As Integer = CType(FreePort.LocalEndpoint, Net.IPEndPoint).Port
        FreePort.Stop()
        ' Runs GoogleTranslateStub.exe under mono with the port as its argument. The Finally block
        ' kills it even when an assertion fails.
        Using Stub As Process = Process.Start("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GoogleTranslateStub.exe") & """ " & Port)
            Try
                ' Points the form's requests at the local port. The form appends its own query to
                ' this address.
                TranslateResX.My.MySettings.Default.GoogleTranslateUrl = "http://127.0.0.1:" & Port & "/language/translate/v2?key="
                _Form.tvStructure.SelectedNode = FindNode("App/Forms/Main")
                AddLanguage("es")
                SelectCells(1, "es")
                ' The stand-in needs a moment to start listening
                For Attempt As Integer = 1 To 50
                    Try
                        Using New Net.Sockets.TcpClient("127.0.0.1", Port)
                        End Using
                        Exit For
                    Catch ex As Net.Sockets.SocketException
                        Threading.Thread.Sleep(200)
                    End Try
                Next
                _Form.miTranslateWithGoogle.PerformClick()
                ' The expected text is what the service returns for "Save changes" from English to
                ' Spanish.
                Assert.Equal("Salva cambios", _Form.dgvTranslationGrid.Rows(1).Cells("es").Value)
                _Form.btnApplyToResX.PerformClick()
                Assert.Equal("Salva cambios", ReadString("App/Forms/Main.es.resx", "Save"))
            Finally
                Stub.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SavedEdits_AreLoadedByANewForm_AndAppliedThere()
        ' The edits span two resources, de on Main and es on Other, and nothing is applied before
        ' saving. The project file must therefore hold pending edits for more than one resource.
        _Form.tvStructure.SelectedNode = FindNode("App/Forms/Main")
        EditCell(1, "de", "Speichern")
        AddLanguage("es")
        _Form.tvStructure.SelectedNode = FindNode("App/Forms/Other")
        EditCell(0, "es", "Cerrar")
        Dim ProjectFile As String = Path.Combine(_Root, "project.xml")
        _Form.SaveProjectXML(ProjectFile)

        ' A fresh form loads the project. Clicking Apply there writes both files, so the Main edit
        ' must come back from the project file even though Main is never selected in this form.
        Using Loaded As New frmMain
            Loaded.Show()
            Loaded.LoadProjectXML(ProjectFile)
            Assert.Equal(_Root, Loaded.lblProjectRootPath.Text)
            Loaded.tvStructure.SelectedNode = FindNode("App/Forms/Other", Loaded)
            Assert.Equal("Cerrar", Loaded.dgvTranslationGrid.Rows(0).Cells("es").Value)
            Loaded.btnApplyToResX.PerformClick()
        End Using
        Assert.Equal("Speichern", ReadString("App/Forms/Main.de.resx", "Save"))
        Assert.Equal("Cerrar", ReadString("App/Forms/Other.es.resx", "Close"))
    End Sub

    ''' <summary>Right-clicks a cell: the menu reads the mouse position when it opens</summary>
    Private Sub OpenMenuOnCell(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer)
        ' Closes any open menu first so that opening runs again. The cursor is moved to the cell
        ' centre because the menu reads the mouse position; DoEvents lets the move take effect
        ' before Show.
        _Form.mnuMenu.Close()
        Dim CellBounds As Drawing.Rectangle = _Form.dgvTranslationGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False)
        ' Bounds at X=100 with Width=80 give a centre X of 140; integer division drops any half
        ' pixel.
        Dim Center As New Drawing.Point(CellBounds.X + CellBounds.Width \ 2, CellBounds.Y + CellBounds.Height \ 2)
        Cursor.Position = _Form.dgvTranslationGrid.PointToScreen(Center)
        Application.DoEvents()
        _Form.mnuMenu.Show(_Form.dgvTranslationGrid, Center)
    End Sub

End Class
