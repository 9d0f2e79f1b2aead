' Shows a project's folders and PHP files in a tree, lists the class, var and function lines of a
' selected PHP file as clickable links, and opens any other file in a plain text editor. The
' project root is the whole text of a per-project file under projectSaveLocation. Load reads that
' root, prepares the PHPDoc output folders and fills the tree through readFolders and readFiles,
' which append rows to the shared folders and files lists that each caller clears first.
' AfterExpand adds deeper folders and files as nodes open, and uses foldersReaded so a folder's
' files are added once. Clicking a link hands its path and line to Form3, and saving text first
' backs the file up into a dated folder through makeCopy.
Imports System.Text.RegularExpressions
Imports System.IO

Namespace PHPDocPRO
Public Class Form2
    ''' <summary>
    ''' Folder holding one projectName.txt per project, whose whole content is that project's root
    ''' folder; the PHPDOC_SAVE_LOCATION environment variable overrides the default.
    ''' </summary>
    Dim projectSaveLocation As String = If(Environment.GetEnvironmentVariable("PHPDOC_SAVE_LOCATION"), "C:\phpdoc")
    ''' <summary>
    ''' Rows from readFolders and readFiles are String arrays of path, level, kind ("dir" or
    ''' "file"), index among siblings, and the path again; the last element becomes the node Tag.
    ''' </summary>
    Dim folders As New ArrayList
    ''' <summary>
    ''' Cleared before each readFiles call, so it holds the PHP files of one folder at a time.
    ''' </summary>
    Dim files As New ArrayList
    ''' <summary>
    ''' Tags of folders whose PHP files are already in the tree, checked before adding them again.
    ''' </summary>
    Dim foldersReaded As New ArrayList
    Public projectName As String
    Dim creator As New phpdocCreator
    ''' <summary>
    ''' Set by AfterSelect when a PHP file yields at least one link; while it stays False the file
    ''' is shown in the text editor instead.
    ''' </summary>
    Dim linkAdded As Boolean = False
    ''' <summary>
    ''' Path of the current selection; btnSave overwrites this file.
    ''' </summary>
    Dim openedFileName As String = ""
    ''' <summary>
    ''' Project root, which makeCopy removes from paths to get the backup's relative folder.
    ''' </summary>
    Dim folderLocation As String = ""
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Centers the form on the virtual screen, which spans all monitors: with that screen 3840
        ' wide and the form 1300 wide, x is 1920 - 650 = 1270.
        Dim x As Double = SystemInformation.VirtualScreen.Width / 2 - Me.Width / 2
        Dim y As Double = SystemInformation.VirtualScreen.Height / 2 - Me.Height / 2
        Me.Location = New System.Drawing.Point(x, y)
        Text = "PHPDoc - " & projectName
        folderLocation = System.IO.File.ReadAllText(projectSaveLocation & "\" & projectName & ".txt")
        Dim parentIndex As Integer = 0
        Dim folder As String = System.IO.File.ReadAllText(projectSaveLocation & "\" & projectName & ".txt")
        ' The output folders and plus/minus images are set up only when PHPDoc is absent; the
        ' images come from the app folder with any \bin\debug or \bin\Debug part removed.
        If (Not System.IO.Directory.Exists(folder & "\PHPDoc")) Then
            System.IO.Directory.CreateDirectory(folder & "\PHPDoc")
            System.IO.Directory.CreateDirectory(folder & "\PHPDoc\files")
            System.IO.Directory.CreateDirectory(folder & "\PHPDoc\images")
            System.IO.Directory.CreateDirectory(folder & "\PHPDoc\orig")
            System.IO.File.Copy(My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\plus.png", folder & "\PHPDoc\images\plus.png")
            System.IO.File.Copy(My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\minus.png", folder & "\PHPDoc\images\minus.png")
        End If
        Dim dt As Date = Date.Now
        Dim dateString As String = dt.ToString("dd.MM.yyyy")
        ' One backup folder per day, named day, month and four-digit year joined by dots, receives
        ' the originals that btnSave backs up.
        If (Not System.IO.Directory.Exists(folder & "\PHPDoc\orig\" & dateString)) Then
            System.IO.Directory.CreateDirectory(folder & "\PHPDoc\orig\" & dateString)
        End If

        folders.Clear()
        files.Clear()
        TreeView1.Nodes.Clear()
        foldersReaded.Clear()
        ' Fills folders with the root's subfolders (level 0) and their subfolders (level 1),
        ' skipping any folder named PHPDoc.
        readFolders(folder, 0)

        Dim siblingIndex As Integer
        Dim baseName As String
        Dim nodeLevel As Integer
        Dim nodeTag As Object
        Dim nodeType As String
        ' Rows arrive parent first, each level-0 folder followed by its level-1 children, so
        ' parentIndex, the sibling index of the latest level-0 folder, names the root node the
        ' next level-1 rows go under. This matches TreeView1.Nodes because only folders are at the
        ' root at this point.
        For Each folderRow As Object In folders
            baseName = Me.baseName(folderRow(0))
            nodeTag = folderRow(4)
            nodeLevel = folderRow(1)
            nodeType = folderRow(2)
            siblingIndex = folderRow(3)
            Dim nodeToAdd As New TreeNode(baseName)
            If nodeType = "dir" And nodeLevel = 0 Then
                parentIndex = siblingIndex
            End If
            If nodeLevel = 0 Then
                nodeToAdd.Tag = nodeTag
                TreeView1.Nodes.Add(nodeToAdd)
            ElseIf nodeLevel = 1 Then
                nodeToAdd.Tag = nodeTag
                TreeView1.Nodes(parentIndex).Nodes.Add(nodeToAdd)
            End If
        Next
        ' A top folder without subfolders gets its PHP files now, so that it can be expanded.
        For Each node As TreeNode In TreeView1.Nodes
            If node.Nodes.Count = 0 Then
                files.Clear()
                readFiles(node.Tag)
                foldersReaded.Add(node.Tag)
                For Each folderRow As Object In files
                    Dim nodeToAdd As New TreeNode(Me.baseName(folderRow(0)))
                    nodeToAdd.Tag = folderRow(4)
                    node.Nodes.Add(nodeToAdd)
                Next
            End If
        Next
        files.Clear()
        ' Root-level PHP files are added after all folders, at the top level of the tree.
        readFiles(folder)
        For Each folderRow As Object In files
            Dim fileBaseName = Me.baseName(folderRow(0))
            Dim fileTag = folderRow(4)
            Dim nodeToAdd As New TreeNode(fileBaseName)
            nodeToAdd.Tag = fileTag
            TreeView1.Nodes.Add(nodeToAdd)
        Next

        ' Extra branch for the HTML and script templates in the app folder; its own Tag is a
        ' directory, so selecting it shows an empty panel.
        Dim phpDocTreeNodeA As New TreeNode("PHPDoc Source Files")
        Dim str As String = My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "")
        phpDocTreeNodeA.Tag = str
        TreeView1.Nodes.Add(phpDocTreeNodeA)

        Dim phpDocTreeNode As New TreeNode("Index")
        str = My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\index.html"
        phpDocTreeNode.Tag = str
        phpDocTreeNodeA.Nodes.Add(phpDocTreeNode)

        phpDocTreeNode = New TreeNode("Document header")
        str = My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\document.header.html"
        phpDocTreeNode.Tag = str
        phpDocTreeNodeA.Nodes.Add(phpDocTreeNode)

        phpDocTreeNode = New TreeNode("Document")
        str = My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\document.html"
        phpDocTreeNode.Tag = str
        phpDocTreeNodeA.Nodes.Add(phpDocTreeNode)

        phpDocTreeNode = New TreeNode("Menus")
        str = My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\menus.html"
        phpDocTreeNode.Tag = str
        phpDocTreeNodeA.Nodes.Add(phpDocTreeNode)

        phpDocTreeNode = New TreeNode("Script")

        str = My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\script.js"
        phpDocTreeNode.Tag = str
        phpDocTreeNodeA.Nodes.Add(phpDocTreeNode)

    End Sub
    Private Sub form2HeightChange() Handles MyBase.SizeChanged
        ' Controls keep fixed offsets from the bottom edge; the null checks let this run whether
        ' or not Panel1 and RichTextBox1 exist at that moment.
        TreeView1.Height = Me.Height - 65
        createDocument.Location = New System.Drawing.Point(320, Me.Height - 73)
        LinkLabel1.Location = New System.Drawing.Point(566, Me.Height - 69)
        btnSave.Location = New System.Drawing.Point(1193, Me.Height - 73)
        If Panel1 IsNot Nothing Then
            Panel1.Size = New Size(948, Me.Height - 90)
            If RichTextBox1 IsNot Nothing Then
                RichTextBox1.Size = New Size(948, Me.Height - 90)
            End If
        End If
    End Sub
    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Every node Tag is a path string, set by Load or AfterExpand.
        Dim fileName As String = TreeView1.SelectedNode.Tag
        openedFileName = fileName
        btnSave.Visible = False
        linkAdded = False
        ' The previous panel is dropped and disposed, with the links or editor of the last
        ' selection, so they do not pile up.
        Me.Controls.Remove(Panel1)
        If Panel1 IsNot Nothing Then Panel1.Dispose()

        Panel1 = New Panel
        Panel1.AutoScroll = True
        Panel1.Location = New Point(320, 13)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(948, Me.Height - 90)
        Panel1.TabIndex = 2
        Me.Controls.Add(Panel1)
        ' Folders, and tags without a dot in their last segment, show an empty panel.
        If baseName(fileName).IndexOf(".") <> -1 And fileName.Length > 1 And Not Directory.Exists(fileName) Then
            ' Only names containing .php are scanned; other files fall through to the editor below
            ' because linkAdded stays False.
            If Not baseName(fileName).IndexOf(".php") = -1 Then
                ' Links stack downward from 18 pixels, 33 apart, in the order their lines appear
                ' in the file.
                Dim y As Integer = 18
                For Each line In System.IO.File.ReadLines(fileName)
                    ' A class line must hold its opening brace and no ( or *, so calls and
                    ' docblock lines starting with * are skipped.
                    If Not line.IndexOf("class ") = -1 And Not line.IndexOf("{") = -1 And line.IndexOf("(") = -1 And line.IndexOf("*") = -1 Then
                        ' Link data is path, line and raw line, each ended by a line feed, which no
                        ' line holds. LinkLabel_Click splits it and reads the first three fields.
                        AddLinkLabel(2, y, line.Replace("{", "").Replace(" {", ""), fileName & vbLf & line & vbLf & line)
                        linkAdded = True
                        y = y + 33
                    End If
                    If Not line.IndexOf("var $") = -1 And line.IndexOf("*") = -1 Then
                        ' A match means var ends a longer token, such as myvar, and the line is
                        ' skipped.
                        Dim insideWord = Regex.Match(line, "([a-zA-Z0-9$.=']+)var")
                        If Not insideWord.Success Then
                            ' Semicolons are removed, as Form3 removes them from var lines before
                            ' it matches them.
                            line = Replace(line, ";", "")
                            Dim rawLine As String = line
                            ' Leading whitespace is stripped for display; each lookahead needs its
                            ' keyword later on the line, which the tests above already ensure for
                            ' var.
                            If Not line.IndexOf("private") = -1 Then
                                line = Regex.Replace(line, "^([\s]+)(?=.*private)", "")
                            Else
                                line = Regex.Replace(line, "^([\s]+)(?=.*var)", "")
                            End If
                            ' The stripped line becomes the second field, and the semicolon-free
                            ' but still indented line the third.
                            AddLinkLabel(2, y, line, fileName & vbLf & line & vbLf & rawLine)
                            linkAdded = True
                            y = y + 33
                        End If
                    End If
                    ' This test sees line after any var edits above, since line was reassigned
                    ' there.
                    If Not line.IndexOf("function ") = -1 And Not line.IndexOf("(") = -1 And line.IndexOf("*") = -1 Then
                        Dim insideWord = Regex.Match(line, "([a-zA-Z0-9$.=']+)function")
                        If Not insideWord.Success Then
                            Dim rawLine As String = line
                            If Not line.IndexOf("private") = -1 Then
                                line = Regex.Replace(line, "^([\s]+)(?=.*private)", "")
                            ElseIf Not line.IndexOf("public") = -1 Then
                                line = Regex.Replace(line, "^([\s]+)(?=.*public)", "")
                            Else
                                line = Regex.Replace(line, "^([\s]+)(?=.*function)", "")
                            End If
                            ' The brace is dropped only from the label text; the second field
                            ' keeps it.
                            AddLinkLabel(2, y, line.Replace("{", "").Replace(" {", ""), fileName & vbLf & line & vbLf & rawLine)
                            linkAdded = True
                            y = y + 33
                        End If
                    End If
                Next
            End If
            ' Reached for any non-PHP file with a dot in its name, and for a PHP file where no
            ' line matched.
            If Not linkAdded Then
                RichTextBox1 = New RichTextBox()
                RichTextBox1.Location = New Point(0, 0)
                RichTextBox1.Name = "RichTextBox1"
                RichTextBox1.Size = New Size(948, Me.Height - 90)
                RichTextBox1.TabIndex = 4
                Panel1.Controls.Add(RichTextBox1)
                ' The whole file is loaded; btnSave writes this text back over openedFileName.
                RichTextBox1.Text = System.IO.File.ReadAllText(fileName)
                btnSave.Visible = True
            End If
        End If
    End Sub
    Private Sub panel1_MouseEnter() Handles Panel1.MouseEnter
        ' Taking focus on hover lets mouse wheel input reach the scrolling panel.
        Panel1.Focus()
    End Sub
    ''' <summary>
    ''' Folders are read one level below the expanded node. A child folder's PHP files are only
    ''' added when it has no subfolders, and foldersReaded stops a folder's files being added twice.
    ''' A child node that already holds nodes is not read again.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterExpand
        Dim baseName As String
        Dim nodeTag As Object
        Dim nodeLevel As Object
        For Each node As TreeNode In e.Node.Nodes
            ' A child counts as a folder when its base name has no dot or it exists as a
            ' directory, and it is filled only while it has no child nodes.
            If (Me.baseName(node.Tag).IndexOf(".") = -1 Or Directory.Exists(node.Tag)) And node.Tag.length > 1 And node.Nodes.Count = 0 Then
                folders.Clear()
                ' Only level-0 rows, the child's direct subfolders, are added below; level-1 rows
                ' read by the recursion are ignored here.
                readFolders(node.Tag, 0)
                ' A child with subfolders gets only those now; its own files are added when it is
                ' expanded, by the block after this loop.
                If folders.Count = 0 Then
                    If Not foldersReaded.Contains(node.Tag) Then
                        files.Clear()
                        readFiles(node.Tag)
                        foldersReaded.Add(node.Tag)
                        For Each folderRow As Object In files
                            baseName = Me.baseName(folderRow(0))
                            nodeTag = folderRow(4)
                            Dim nodeToAdd As New TreeNode(baseName)
                            nodeToAdd.Tag = nodeTag
                            node.Nodes.Add(nodeToAdd)
                        Next
                    End If
                End If
                For Each folderRow As Object In folders
                    baseName = Me.baseName(folderRow(0))
                    nodeTag = folderRow(4)
                    nodeLevel = folderRow(1)
                    If nodeLevel = 0 Then
                        Dim nodeToAdd As New TreeNode(baseName)
                        nodeToAdd.Tag = nodeTag
                        node.Nodes.Add(nodeToAdd)
                    End If
                Next
            End If
        Next
        ' The expanded node's own PHP files are appended after its folders, once per folder.
        If Not foldersReaded.Contains(e.Node.Tag) Then
            files.Clear()
            readFiles(e.Node.Tag)
            foldersReaded.Add(e.Node.Tag)
            For Each folderRow As Object In files
                baseName = Me.baseName(folderRow(0))
                nodeTag = folderRow(4)
                Dim nodeToAdd As New TreeNode(baseName)
                nodeToAdd.Tag = nodeTag
                e.Node.Nodes.Add(nodeToAdd)
            Next
        End If
    End Sub
    Public Sub LinkLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Fields are path, display line and raw line as built in AfterSelect; they are set on the
        ' Form3 default instance before ShowDialog, which blocks until that form closes.
        Dim theData As String() = Split(CType(sender, LinkLabel).Links(0).LinkData, vbLf)
        Form3.fileName = theData(0)
        Form3.fileLineString = theData(1)
        Form3.fileLineStringPure = theData(2)
        Form3.folderLocation = System.IO.File.ReadAllText(projectSaveLocation & "\" & projectName & ".txt")
        Form3.ShowDialog()
    End Sub
    Private Sub AddLinkLabel(ByVal X As Integer, ByVal Y As Integer, ByVal Text As String, ByVal URL As String)
        Dim linklbl As New LinkLabel
        linklbl.Text = Text
        linklbl.AutoSize = True
        linklbl.Location = New Point(X, Y)
        ' The whole text is one link whose LinkData carries the line-feed-separated fields.
        linklbl.Links.Add(0, linklbl.Text.Length, URL)
        linklbl.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        ' Labels for private members are red, all others black.
        If Not Text.IndexOf("private ") = -1 Then
            linklbl.LinkColor = Color.Red
        Else
            linklbl.LinkColor = Color.Black
        End If

        linklbl.Font = New System.Drawing.Font(linklbl.Font.FontFamily, 12, linklbl.Font.Style)
        ' Clicking anywhere on the label, not only on the link area, calls LinkLabel_Click.
        AddHandler linklbl.Click, AddressOf LinkLabel_Click
        Panel1.Controls.Add(linklbl)
    End Sub
    Private Function readFolders(ByRef folderName As String, ByRef nodeLevel As Integer) As Boolean
        ' Levels 0 and 1 are read; the call for level 2 returns at once, so at most two levels
        ' below folderName are listed.
        If nodeLevel > 1 Then
            Return False
        End If
        Dim folderIndex As Integer = 0
        Dim subfolders As String() = System.IO.Directory.GetDirectories(folderName)
        Dim sdir As String
        For Each sdir In subfolders
            If baseName(sdir) <> "PHPDoc" Then
                ' folderIndex counts only non-PHPDoc folders, the node index Load relies on; the
                ' row is added before the recursion so children follow their parent.
                folders.Add(New String() {sdir, nodeLevel, "dir", folderIndex, sdir})
                readFolders(sdir, nodeLevel + 1)
                folderIndex = folderIndex + 1
            End If
        Next
        Return True
    End Function
    Private Function readFiles(ByRef folderName As String) As Boolean
        Dim fileIndex As Integer = 0
        If (IO.Directory.Exists(folderName)) Then
            Dim folderFiles As String() = System.IO.Directory.GetFiles(folderName)
            Dim sdir As String
            For Each sdir In folderFiles
                ' StartsWith accepts any extension beginning with .php, such as .php5, and is
                ' case-sensitive, so .PHP is not listed.
                If Path.GetExtension(sdir).StartsWith(".php") Then
                    ' Level is always 0 for files; callers use only the path fields of these rows.
                    files.Add(New String() {sdir, 0, "file", fileIndex, sdir})
                    fileIndex = fileIndex + 1
                End If
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Mirrors the file's path relative to folderLocation under sDestination. For example, with
    ''' folderLocation C:\site, C:\site\lib\a.php is copied to sDestination\lib\a.php, and \lib is
    ''' created first if missing. A file outside folderLocation keeps its whole folder path, less the
    ''' drive's colon: C:\app\index.html is copied to sDestination\C\app\index.html.
    ''' </summary>
    Private Sub makeCopy(fileToCopy As String, sDestination As String)
        ' Cuts off the base name and its separator, leaving the containing folder.
        Dim newFolder As String = fileToCopy.Remove(fileToCopy.Length - baseName(fileToCopy).Length - 1)
        newFolder = Replace(newFolder, folderLocation, "").Replace(":", "")
        Dim createFolder As String = ""
        For Each folderName In newFolder.Split("\")
            If folderName.Length > 0 Then
                createFolder &= "\" & folderName
                If Not Directory.Exists(sDestination & createFolder) Then
                    Directory.CreateDirectory(sDestination & createFolder)
                End If
            End If
        Next
        If Directory.Exists(sDestination & createFolder) Then
            ' An existing backup is never overwritten, so the dated folder keeps the version from
            ' before that day's first save.
            If Not System.IO.File.Exists(sDestination & newFolder & "\" & baseName(fileToCopy)) Then
                System.IO.File.Copy(fileToCopy, sDestination & newFolder & "\" & baseName(fileToCopy))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the text after the last '\' or '/'. A string with neither is returned whole.
    ''' </summary>
    Private Function baseName(ByVal fullName) As String
        Dim pathParts = Split(Replace(fullName, "/", "\"), "\")
        Return pathParts(pathParts.Length - 1)
    End Function
    Private Sub createDocument_Click(sender As Object, e As EventArgs) Handles createDocument.Click
        creator.projectName = projectName
        ' The project root is read again from the project file on each click.
        creator.projectLocation = System.IO.File.ReadAllText(projectSaveLocation & "\" & projectName & ".txt")
        creator.docCreator()
    End Sub
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Opens the PHPDoc reference page through the shell, which uses the default browser.
        System.Diagnostics.Process.Start("http://phpdoc.org/docs/latest/references/phpdoc/index.html")
    End Sub
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim dt As Date = Date.Now
        Dim dateString As String = dt.ToString("dd.MM.yyyy")
        ' The backup is taken before writing, so the copy is the version still on disk before this
        ' save.
        makeCopy(openedFileName, folderLocation & "\PHPDoc\orig\" & dateString)
        System.IO.File.WriteAllText(openedFileName, RichTextBox1.Text)
    End Sub
End Class
End Namespace
