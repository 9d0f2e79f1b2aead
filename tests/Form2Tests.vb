''' <summary>
''' Checks Form2's tree of the project folder, its declaration links, its editor and its save
''' button, all against the "shop" project. Names reads node texts in order, and NodeAt walks a path
''' of node names one level at a time. Open creates a Form2 for "shop", shows it, and, when a node
''' is named, expands lib first, because lib's PHP files appear only after it is expanded. The tests
''' expect the PHPDoc folders to be created on opening, children to load on expansion without being
''' duplicated, and each file to be backed up into a dated folder under PHPDoc\orig.
''' </summary>
Public Class Form2Tests
    Private Shared Function Names(nodes As TreeNodeCollection) As String()
        Return nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    ''' <summary>
    ''' Single fails if a level has no match or more than one, so a missing or duplicated node fails
    ''' right here, and an empty path returns Nothing.
    ''' </summary>
    Private Shared Function NodeAt(form As Form2, ParamArray names As String()) As TreeNode
        Dim nodes As TreeNodeCollection = form.TreeView1.Nodes
        Dim node As TreeNode = Nothing
        For Each name In names
            node = nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = name)
            nodes = node.Nodes
        Next
        Return node
    End Function

    ''' <summary>
    ''' Opens the project "shop" and, where a node is named, expands lib and selects it.
    ''' </summary>
    Private Shared Function Open(ParamArray selected As String()) As Form2
        ' projectName is set before Show, so the tree and folders are built for "shop".
        Dim form As New Form2 With {.projectName = "shop"}
        form.Show()
        If selected.Length > 0 Then
            ' Expanding lib adds Shop.php under it, which a selection of "lib", "Shop.php" needs.
            NodeAt(form, "lib").Expand()
            form.TreeView1.SelectedNode = NodeAt(form, selected)
        End If
        Return form
    End Function

    <Fact>
    Public Sub OpeningAProjectMakesItsFoldersAndShowsTheTree()
        Dim project As New TestProject()
        Using form = Open()
            Assert.True(File.Exists(project.PathOf("PHPDoc", "images", "plus.png")))
            Assert.True(File.Exists(project.PathOf("PHPDoc", "images", "minus.png")))
            Assert.True(Directory.Exists(project.PathOf("PHPDoc", "files")))
            ' The dated backup folder uses a two-digit day, a two-digit month and a four-digit
            ' year, separated by dots.
            Assert.True(Directory.Exists(project.PathOf("PHPDoc", "orig", Date.Now.ToString("dd.MM.yyyy"))))
            ' At the top level, folders come before PHP files. notes.txt and the PHPDoc folder are
            ' not listed, and a fixed "PHPDoc Source Files" node comes last.
            Assert.Equal({"lib", "index.php", "PHPDoc Source Files"}, Names(form.TreeView1.Nodes))
            ' Before lib is expanded it holds only its subfolder.
            Assert.Equal({"sub"}, Names(NodeAt(form, "lib").Nodes))
            Assert.Equal({"Index", "Document header", "Document", "Menus", "Script"}, Names(NodeAt(form, "PHPDoc Source Files").Nodes))
            ' The link label and the progress bar must not overlap in the layout.
            Assert.False(form.LinkLabel1.Bounds.IntersectsWith(form.ProgressBar1.Bounds))
        End Using
    End Sub

    <Fact>
    Public Sub NextOnASecondProjectTitlesForm2WithThatProjectAlone()
        Dim project As New TestProject()
        Dim titles As New List(Of String)
        Dim opened As Form2 = Nothing
        Using form As New Form1()
            form.Show()
            form.projectFolder.Text = project.Folder
            ' The same Form1 and folder are used with two names, and each Next must open a Form2
            ' titled with only the name just entered.
            For Each name In {"first", "second"}
                form.projectName.Text = name
                TestProject.WhenModal(Of Form2)(Sub(f)
                                                    opened = f
                                                    titles.Add(f.Text)
                                                End Sub)
                form.step2.PerformClick()
            Next
        End Using
        ' The last Form2 was only closed by WhenModal, so it is disposed here.
        opened.Dispose()
        Assert.Equal({"PHPDoc - first", "PHPDoc - second"}, titles)
    End Sub

    <Fact>
    Public Sub ExpandingFoldersTwiceAddsTheirSubfoldersAndPhpFilesOnce()
        Dim project As New TestProject()
        ' The folder name contains a dot, so it must still be treated as a folder and not as a
        ' file.
        Directory.CreateDirectory(project.PathOf("lib", "sub", "v1.2"))
        File.WriteAllText(project.PathOf("lib", "sub", "v1.2", "d.php"), "<?php")
        Using form = Open()
            For Each folder In {NodeAt(form, "lib"), NodeAt(form, "lib", "sub")}
                ' Each folder is expanded and collapsed twice, and expanding it again must not add
                ' its children a second time.
                For i = 1 To 2
                    folder.Expand()
                    folder.Collapse()
                Next
            Next
            ' After expansion, subfolders are listed before PHP files.
            Assert.Equal({"sub", "Shop.php"}, Names(NodeAt(form, "lib").Nodes))
            Assert.Equal({"v1.2", "util.php"}, Names(NodeAt(form, "lib", "sub").Nodes))
            Assert.Equal({"d.php"}, Names(NodeAt(form, "lib", "sub", "v1.2").Nodes))
            form.TreeView1.SelectedNode = NodeAt(form, "lib", "sub", "v1.2")
            ' Selecting a folder puts no declaration links in Panel1.
            Assert.Empty(form.Panel1.Controls)
        End Using
    End Sub

    <Fact>
    Public Sub ATopFolderHoldingOnlyAPhpFileListsItOnce()
        Dim project As New TestProject()
        ' The top-level folder has no subfolders, only one PHP file.
        Directory.CreateDirectory(project.PathOf("inc"))
        File.WriteAllText(project.PathOf("inc", "h.php"), "<?php")
        Using form = Open()
            For i = 1 To 2
                NodeAt(form, "inc").Expand()
                NodeAt(form, "inc").Collapse()
            Next
            Assert.Equal({"h.php"}, Names(NodeAt(form, "inc").Nodes))
        End Using
    End Sub

    <Fact>
    Public Sub SelectingAPhpFileListsItsDeclarationsAsLinks()
        Dim project As New TestProject()
        Using form = Open("lib", "Shop.php")
            Dim links = form.Panel1.Controls.Cast(Of LinkLabel)().ToArray()
            ' A line ending in a brace loses the brace but keeps the space before it, and a
            ' variable line loses its semicolon. The abstract declaration, which has no body,
            ' keeps its semicolon.
            Assert.Equal({"class Shop ", "var $items", "private var $total", "public function add($name, $price) ", "private function recount() ",
                          "abstract protected function check($id);"}, links.Select(Function(l) l.Text).ToArray())
            ' The links are stacked 33 pixels apart starting at 18, that is, 18 + 33 × i for i
            ' from 0 to 5.
            Assert.Equal({18, 51, 84, 117, 150, 183}, links.Select(Function(l) l.Top).ToArray())
            ' Private declarations are red and all the others are black.
            Assert.Equal({Color.Black, Color.Black, Color.Red, Color.Black, Color.Red, Color.Black}, links.Select(Function(l) l.LinkColor).ToArray())
            ' The save button stays hidden while declarations are shown as links.
            Assert.False(form.btnSave.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub AFileWithoutDeclarationsOpensInTheEditorAndSaveBacksItUp()
        Dim project As New TestProject()
        Dim util As String = project.PathOf("lib", "sub", "util.php")
        Dim backup As String = project.PathOf("PHPDoc", "orig", Date.Now.ToString("dd.MM.yyyy"), "lib", "sub", "util.php")
        Using form = Open("PHPDoc Source Files", "Index")
            Dim editor As RichTextBox = form.RichTextBox1
            ' The Index source page is a template that still holds the {projectName} placeholder.
            Assert.Contains("{projectName}", editor.Text)
            ' Lines wider than the box's default width do not wrap.
            Assert.Equal(Array.IndexOf(editor.Lines, "</html>"), editor.GetLineFromCharIndex(editor.Text.IndexOf("</html>")))
            form.TreeView1.SelectedNode = NodeAt(form, "lib", "sub", "util.php")
            Assert.True(form.btnSave.Visible)
            ' util.php has no declarations, so it opens in the editor instead. Its trailing line
            ' feed produces an empty last line.
            Assert.Equal("<?php|$x = 1;|", Join(form.RichTextBox1.Lines, "|"))
            ' After two saves the file holds the second text, but the dated backup still holds the
            ' original content, so a later save does not overwrite the backup.
            For Each edited In {"first", "second"}
                form.RichTextBox1.Text = edited
                form.btnSave.PerformClick()
            Next
            Assert.Equal("second", File.ReadAllText(util))
            Assert.Equal("<?php" & vbLf & "$x = 1;" & vbLf, File.ReadAllText(backup))
            ' A top-level file's backup goes straight into the dated folder, with no subfolder.
            form.TreeView1.SelectedNode = NodeAt(form, "index.php")
            form.RichTextBox1.Text = "top"
            form.btnSave.PerformClick()
            Assert.Equal("top", File.ReadAllText(project.PathOf("index.php")))
            Assert.Equal("<?php" & vbLf & "echo 'hello';" & vbLf, File.ReadAllText(project.PathOf("PHPDoc", "orig", Date.Now.ToString("dd.MM.yyyy"), "index.php")))
        End Using
    End Sub

    <Fact>
    Public Sub ClickingALinkOpensForm3OnThatLine()
        Dim project As New TestProject()
        Using form = Open("lib", "Shop.php")
            Dim link = form.Panel1.Controls.Cast(Of LinkLabel)().Single(Function(l) l.Text.StartsWith("public function"))
            Dim opened As Form3 = Nothing
            TestProject.WhenModal(Of Form3)(Sub(f) opened = f)
            ' OnClick is protected, so it is invoked by reflection to raise the link's Click.
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(link, {EventArgs.Empty})
            opened.Dispose()
            ' Form3 receives the file path, the declaration with its indentation removed, the raw
            ' line with its indentation, the project folder, and the doc comment found above the
            ' declaration.
            Assert.Equal({project.PathOf("lib", "Shop.php"), "public function add($name, $price) {", "    public function add($name, $price) {", project.Folder, "* Adds an item."},
                         {opened.fileName, opened.fileLineString, opened.fileLineStringPure, opened.folderLocation, opened.RichTextBox1.Lines(1)})
            link = form.Panel1.Controls.Cast(Of LinkLabel)().Single(Function(l) l.Text.StartsWith("abstract"))
            TestProject.WhenModal(Of Form3)(Sub(f) opened = f)
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(link, {EventArgs.Empty})
            opened.Dispose()
            ' For a declaration with no body, both line fields keep the semicolon.
            Assert.Equal({"abstract protected function check($id);", "    abstract protected function check($id);"}, {opened.fileLineString, opened.fileLineStringPure})
        End Using
    End Sub
End Class
