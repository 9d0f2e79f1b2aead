' Shows a PHP project as a folder tree, lists each PHP file's class and function lines as
' clickable links, and lets a file with no such lines be edited and saved. Load reads the
' project's root path from a text file named after the project, prepares the PHPDoc output folders
' and builds the first two tree levels. It builds them from readFolders and readFiles, which fill
' the shared folders and files lists. AfterExpand reuses those lists to add deeper levels on
' demand, with foldersReaded recording which folders already have their files added. Selecting a
' node rebuilds Panel1, link clicks hand the file and line to Form3, and saving first copies the
' unedited file into a dated backup tree through makeCopy.
Imports System.IO
Namespace PHPDoc
Public Class Form2

    ''' <summary>
    ''' Folder holding one &lt;project&gt;.txt per project, whose content is that project's root
    ''' folder path.
    ''' </summary>
    Dim projectSaveLocation As String = "C:\phpdoc"
    ''' <summary>
    ''' Filled by readFolders with string arrays {path, level, "dir", sibling index, path}; cleared
    ''' and refilled by Load and by each folder scan in AfterExpand.
    ''' </summary>
    Dim folders As ArrayList = New ArrayList
    ''' <summary>
    ''' Filled by readFiles in the same layout, with level 0 and "file"; cleared before each scan.
    ''' </summary>
    Dim files As ArrayList = New ArrayList
    ''' <summary>
    ''' Folder paths whose PHP files were already added as nodes, so a repeated expand does not add
    ''' them twice.
    ''' </summary>
    Dim foldersReaded As ArrayList = New ArrayList
    Public project As String
    Dim creator As phpdocCreator = New phpdocCreator
    ''' <summary>
    ''' Set in AfterSelect when the selected file produced at least one link; decides whether the
    ''' editor is shown instead.
    ''' </summary>
    Dim linkAdded As Boolean = False
    ''' <summary>
    ''' Path of the last selected node, which btnSave backs up and overwrites.
    ''' </summary>
    Dim openedFileName As String = ""
    ''' <summary>
    ''' Project root path, stripped from file paths in makeCopy to get their folder relative to the
    ''' project.
    ''' </summary>
    Dim folderLocation As String = ""
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' project must already be set by the caller, since every path below comes from that
        ' project's txt file.
        ProgressBar1.Visible = False
        ' Centers on the virtual screen, which spans all monitors.
        Dim x As Double = (SystemInformation.VirtualScreen.Width / 2) - (Me.Width / 2)
        Dim y As Double = (SystemInformation.VirtualScreen.Height / 2) - (Me.Height / 2)
        Me.Location = New Point(x, y)
        Me.Text = Me.Text & project
        folderLocation = File.ReadAllText(projectSaveLocation & "\" & project & ".txt")
        Dim projectLocation As String = File.ReadAllText(projectSaveLocation & "\" & project & ".txt")
        Dim parentIndex As Integer = 0
        ' The output layout is created only when PHPDoc is missing, so the images are copied once.
        ' They come from the application folder with a trailing \bin\debug segment removed, so a
        ' debug build reads them from the project folder.
        If (Not Directory.Exists(projectLocation & "\PHPDoc")) Then
            Directory.CreateDirectory(projectLocation & "\PHPDoc")
            Directory.CreateDirectory(projectLocation & "\PHPDoc\files")
            Directory.CreateDirectory(projectLocation & "\PHPDoc\images")
            Directory.CreateDirectory(projectLocation & "\PHPDoc\orig")
            File.Copy(My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\plus.png", projectLocation & "\PHPDoc\images\plus.png")
            File.Copy(My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\minus.png", projectLocation & "\PHPDoc\images\minus.png")
        End If
        ' One backup folder per day, named day.month.year; btnSave copies into it.
        Dim saveDate As String = Date.Now.ToString("dd.MM.yyyy")
        If (Not Directory.Exists(projectLocation & "\PHPDoc\orig\" & saveDate)) Then
            Directory.CreateDirectory(projectLocation & "\PHPDoc\orig\" & saveDate)
        End If
        folders.Clear()
        files.Clear()
        TreeView1.Nodes.Clear()
        foldersReaded.Clear()
        ' readFolders fills folders depth-first, each folder directly followed by its own
        ' subfolders.
        readFolders(projectLocation, 0)
        For Each folder In folders
            Dim nodeName As String = baseName(folder(0))
            Dim folderTag = folder(4)
            Dim nodeLevel As Integer = folder(1)
            Dim nodeType As String = folder(2)
            Dim siblingIndex As Integer = folder(3)
            Dim nodeToAdd As TreeNode = New TreeNode(nodeName)
            ' parentIndex keeps the tree index of the latest top-level folder. siblingIndex equals that
            ' index because top-level folders are added first, in scan order, and PHPDoc is
            ' skipped without counting. Each level-1 entry follows its parent because readFolders
            ' recurses right after adding the parent.
            If (nodeType = "dir") And (nodeLevel = 0) Then
                parentIndex = siblingIndex
            End If
            If (nodeLevel = 0) Then
                nodeToAdd.Tag = folderTag
                TreeView1.Nodes.Add(nodeToAdd)
            Else
                ' Level-1 entries go under the node at parentIndex; folders holds no deeper levels
                ' after this scan.
                If (nodeLevel = 1) Then
                    nodeToAdd.Tag = folderTag
                    TreeView1.Nodes(parentIndex).Nodes.Add(nodeToAdd)
                End If
            End If
        Next
        ' PHP files directly in the project root become top-level nodes after all folders.
        readFiles(projectLocation)
        For Each fileLoc In files
            Dim nodeName As String = baseName(fileLoc(0))
            Dim folderTag = fileLoc(4)
            Dim nodeToAdd As TreeNode = New TreeNode(nodeName)
            nodeToAdd.Tag = folderTag
            TreeView1.Nodes.Add(nodeToAdd)
        Next
    End Sub
    Private Sub form2HeightChange() Handles Me.SizeChanged
        ' Fixed offsets keep the tree and bottom controls tied to the form's bottom edge; the
        ' editor is resized only once it exists.
        TreeView1.Height = Me.Height - 65
        createDocument.Location = New Point(320, Me.Height - 73)
        LinkLabel1.Location = New Point(453, Me.Height - 69)
        btnSave.Location = New Point(1193, Me.Height - 73)
        If Not Panel1 Is Nothing Then

            Panel1.Size = New Size(948, Me.Height - 90)
            If Not RichTextBox1 Is Nothing Then
                RichTextBox1.Size = New Size(948, Me.Height - 90)
            End If

        End If
    End Sub
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' The Tag holds the node's full path.
        Dim fileLoc As String = TreeView1.SelectedNode.Tag
        openedFileName = fileLoc
        btnSave.Visible = False
        linkAdded = False
        ' The panel is rebuilt on every selection, which discards and disposes the previous
        ' file's links or editor.
        Me.Controls.Remove(Panel1)
        If Not Panel1 Is Nothing Then Panel1.Dispose()
        Panel1 = New Panel
        Panel1.AutoScroll = True
        Panel1.Location = New Point(320, 13)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(948, Me.Height - 90)
        Panel1.TabIndex = 1
        Me.Controls.Add(Panel1)
        ' A dot in the last path segment marks a file, unless it names a folder. Folders get no
        ' panel content.
        If baseName(fileLoc).IndexOf(".") <> -1 And fileLoc.Length > 1 And Not Directory.Exists(fileLoc) Then
            ' Links start 18 px down and each takes 33 px, so the third link sits at 84.
            Dim Y As Integer = 18
            For Each line As String In File.ReadLines(fileLoc)

                ' A class line needs "{" and no "(", while a function line needs "(", so one line
                ' gives at most one link. Its data is path;line for LinkLabel_Click to split.
                If (line.IndexOf("class ") <> -1) And (line.IndexOf("{") <> -1) And (line.IndexOf("(") = -1) Then
                    AddLinkLabel(2, Y, line.Replace("{", ""), fileLoc & ";" & line)
                    linkAdded = True
                    Y = Y + 33
                End If
                If (line.IndexOf("function ") <> -1) And (line.IndexOf("(") <> -1) Then
                    AddLinkLabel(2, Y, line.Replace("{", ""), fileLoc & ";" & line)
                    linkAdded = True
                    Y = Y + 33
                End If


            Next

            ' Only a file without any class or function line opens in the editable box, and only
            ' then is Save shown.
            If (Not linkAdded) Then
                RichTextBox1 = New RichTextBox
                RichTextBox1.Location = New Point(0, 0)
                RichTextBox1.Name = "RichTextBox1"
                RichTextBox1.Size = New Size(948, Me.Height - 90)
                RichTextBox1.TabIndex = 4
                RichTextBox1.Text = File.ReadAllText(fileLoc)
                Panel1.Controls.Add(RichTextBox1)
                btnSave.Visible = True
            End If
        End If
    End Sub
    Private Sub TreeView1_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        For Each nodeExp As TreeNode In e.Node.Nodes
            ' A child counts as a folder when its name has no dot or it exists as a directory, and
            ' it is scanned only while it has no child nodes.
            If (baseName(nodeExp.Tag).IndexOf(".") = -1 Or Directory.Exists(nodeExp.Tag)) And (nodeExp.Tag.length > 1) And (nodeExp.Nodes.Count = 0) Then
                folders.Clear()
                ' Scans each child folder that has no nodes yet. Only its level-0 entries, its
                ' direct subfolders, become nodes here.
                readFolders(nodeExp.Tag, 0)
                ' A child with no subfolders gets its PHP files at once; foldersReaded stops them
                ' being added again when that child is later expanded.
                If (folders.Count = 0) Then
                    If (Not foldersReaded.Contains(nodeExp.Tag)) Then
                        files.Clear()
                        readFiles(nodeExp.Tag)
                        foldersReaded.Add(nodeExp.Tag)
                        For Each fileLoc In files
                            Dim nodeName As String = baseName(fileLoc(0))
                            Dim nodeTag = fileLoc(4)
                            Dim nodeToAdd As TreeNode = New TreeNode(nodeName)
                            nodeToAdd.Tag = nodeTag
                            nodeExp.Nodes.Add(nodeToAdd)
                        Next
                    End If
                End If
                For Each folder In folders
                    Dim nodeName As String = baseName(folder(0))
                    Dim nodeTag = folder(4)
                    Dim nodeLevel = folder(1)
                    If (nodeLevel = 0) Then
                        Dim nodeToAdd As TreeNode = New TreeNode(nodeName)
                        nodeToAdd.Tag = nodeTag
                        nodeExp.Nodes.Add(nodeToAdd)
                    End If
                Next
            End If
        Next
        ' Adds the expanded node's own PHP files on its first expand, after its subfolders.
        If (Not foldersReaded.Contains(e.Node.Tag)) Then
            files.Clear()
            readFiles(e.Node.Tag)
            foldersReaded.Add(e.Node.Tag)
            For Each fileLoc In files
                Dim nodeName As String = baseName(fileLoc(0))
                Dim nodeTag = fileLoc(4)
                Dim nodeToAdd As TreeNode = New TreeNode(nodeName)
                nodeToAdd.Tag = nodeTag
                e.Node.Nodes.Add(nodeToAdd)
            Next
        End If
    End Sub
    Public Sub LinkLabel_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim lnkLbl As LinkLabel = DirectCast(sender, LinkLabel)
        ' Part 0 is the file path and part 1 the line text up to any further semicolon.
        Dim linkData As String() = Split(lnkLbl.Links(0).LinkData, ";")
        ' Form3's shared fields are set before ShowDialog, which blocks until Form3 closes.
        Form3.fileName = linkData(0)
        Form3.fileLineString = linkData(1)
        Form3.folderLocation = File.ReadAllText(projectSaveLocation & "\" & project & ".txt")
        Form3.ShowDialog()
    End Sub
    Private Sub AddLinkLabel(ByVal X As Integer, ByVal Y As Integer, ByVal Text As String, ByVal URL As String)
        Dim lnkLbl As LinkLabel = New LinkLabel()
        lnkLbl.Text = Text
        lnkLbl.AutoSize = True
        lnkLbl.Location = New Point(X, Y)
        ' The whole text is one link carrying URL as its data.
        lnkLbl.Links.Add(0, lnkLbl.Text.Length, URL)
        lnkLbl.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        ' Lines containing "private " are shown in red.
        If Text.IndexOf("private ") <> -1 Then
            lnkLbl.LinkColor = Color.Red
        Else
            lnkLbl.LinkColor = Color.Black
        End If
        lnkLbl.Font = New Font(lnkLbl.Font.FontFamily, 12, lnkLbl.Font.Style)
        AddHandler lnkLbl.Click, AddressOf LinkLabel_Click
        Panel1.Controls.Add(lnkLbl)
    End Sub
    'Direktorio struktūras nuskaitymas
    Private Function readFolders(ByRef folderName As String, ByRef nodeLevel As Integer) As Boolean
        ' Each folder is added before its own subfolders, a counts only siblings other than
        ' PHPDoc, and a call at level 2 returns False without scanning, so only levels 0 and 1 are
        ' collected.
        If nodeLevel <= 1 Then
            Dim a As Integer = 0
            'Cikliškai nuskaitomi direktorijų pavadinimai
            For Each s As String In System.IO.Directory.GetDirectories(folderName)
                If Not baseName(s) = "PHPDoc" Then
                    ' The path is stored twice: index 0 gives the node name and index 4 the tag.
                    folders.Add(New String() {s, nodeLevel, "dir", a, s})
                    readFolders(s, nodeLevel + 1)
                    a = a + 1
                End If
            Next
            Return True
        Else
            Return False
        End If
    End Function
    Private Function readFiles(ByRef folderName As String) As Boolean
        Dim b As Integer = 0
        ' Not recursive: only files directly in folderName are read, and b counts matching files
        ' only.
        For Each f As String In System.IO.Directory.GetFiles(folderName)
            ' Matches a file whose extension starts with ".php".
            If Path.GetExtension(f).StartsWith(".php") Then
                files.Add(New String() {f, 0, "file", b, f})
                b = b + 1
            End If
        Next
        Return True
    End Function
    Private Sub makeCopy(fileToCopy As String, sDestination As String)
        ' With folderLocation C:\site and file C:\site\lib\a.php, destination becomes \lib, so
        ' \lib is created under sDestination and the file goes to sDestination\lib\a.php.
        Dim destination As String = Replace(fileToCopy, "\" & baseName(fileToCopy), "")
        destination = Replace(destination, folderLocation, "")
        Dim dest As String = ""
        ' Creates each level of the relative path in turn, skipping the empty segment before the
        ' leading backslash.
        For Each newDir As String In destination.Split("\")
            If newDir.Length > 0 Then
                dest = dest & "\" & newDir
                System.IO.Directory.CreateDirectory(sDestination & dest)
            End If
        Next
        ' An existing copy is never overwritten, so the backup keeps the version from before the
        ' first save of that day.
        If Not System.IO.File.Exists(sDestination & destination & "\" & baseName(fileToCopy)) Then
            System.IO.File.Copy(fileToCopy, sDestination & destination & "\" & baseName(fileToCopy))
        End If
    End Sub
    Private Function baseName(ByVal fullName As Object) As String
        Dim myStrings() As String
        ' Returns the text after the last backslash, or the whole string when there is none; a
        ' path ending in a backslash yields an empty name. The Object parameter lets node Tags be
        ' passed directly.
        myStrings = Split(fullName, "\")
        Return myStrings(myStrings.Length - 1)
    End Function
    Private Sub createDocument_Click(sender As Object, e As EventArgs) Handles createDocument.Click
        ' The project path is reread from its txt file on each click before docCreator runs.
        creator.projectLocation = File.ReadAllText(projectSaveLocation & "\" & project & ".txt")
        creator.docCreator()
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Opens the documentation reference page with the system's default handler for web
        ' addresses.
        Process.Start("http://phpdoc.org/docs/latest/references/phpdoc/index.html")
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim saveDate As String = Date.Now.ToString("dd.MM.yyyy")
        ' The copy runs before the write, so the dated backup holds the file as it was on disk.
        makeCopy(openedFileName, folderLocation & "\PHPDoc\orig\" & saveDate)
        ' Replaces the whole file with the editor's text.
        File.WriteAllText(openedFileName, RichTextBox1.Text)
    End Sub
End Class
End Namespace
