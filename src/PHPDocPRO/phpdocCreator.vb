' Generates an HTML documentation site for a PHP project inside its PHPDoc folder, filling HTML
' templates read from the application's folder. docCreator runs the steps in a fixed order: index
' page, document page, folder menu, then one page per PHP file. It advances Form2's progress bar
' after each step and finally opens the index. The menu and page steps both walk the project tree
' recursively and skip folders named PHPDoc. Both derive the same "files\<relative
' path>\<name>.html" paths, so menu links reach the generated pages. Each page comes from scanning
' the PHP source line by line for doc comments and class, var and function lines, giving a linked
' outline followed by colored excerpts.
Imports System.IO
Imports System.Text.RegularExpressions
Namespace PHPDocPRO
Public Class phpdocCreator
    ''' <summary>
    ''' Text put into the index template in place of {projectName}.
    ''' </summary>
    Public projectName As String = ""
    ''' <summary>
    ''' Root folder that is scanned and under which PHPDoc is written. Relative paths are cut out of
    ''' it by string replacement, e.g. "C:\p\A" minus "C:\p" gives "\A", so it is expected without a
    ''' trailing backslash.
    ''' </summary>
    Public projectLocation As String = ""

    ''' <summary>
    ''' Menu HTML built up across the recursive recursiveMenu calls; createMenus resets it first.
    ''' </summary>
    Private listOfMenus As String = ""
    ''' <summary>
    ''' Last subfolder recursiveMenu stepped into; after a folder's loop it still equals that folder
    ''' only when the folder had no subfolders of its own.
    ''' </summary>
    Private lastSubfolder As String = ""
    Public Sub docCreator()
        Form2.ProgressBar1.Value = 0
        Form2.ProgressBar1.PerformStep()
        ' Each step runs on a pool thread and is waited on before the next begins, so the steps
        ' never overlap and the progress bar is touched only here, between them.
        Task.Run(Sub() createIndex()).Wait()
        Form2.ProgressBar1.PerformStep()
        Task.Run(Sub() createDocument()).Wait()
        Form2.ProgressBar1.PerformStep()
        Task.Run(Sub() createMenus()).Wait()
        Form2.ProgressBar1.PerformStep()
        Task.Run(Sub() createFiles()).Wait()
        Form2.ProgressBar1.PerformStep()
        Process.Start(projectLocation & "\PHPDoc\index.html")
    End Sub
    Private Sub createIndex()
        Dim contents As String
        ' Templates are read from the application folder with "\bin\debug" or "\bin\Debug"
        ' removed, so "C:\app\bin\Debug" gives "C:\app\index.html".
        Dim appPath As String = My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\index.html"
        contents = File.ReadAllText(appPath).Replace("{projectName}", projectName)
        ' The PHPDoc folder is not created here, so it must already exist under projectLocation
        ' before this write.
        File.WriteAllText(projectLocation & "\PHPDoc\index.html", contents)
    End Sub
    Private Sub createDocument()
        Dim contents As String
        Dim appPath As String = My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\document.html"
        ' Copied unchanged; unlike the index, no placeholder is filled.
        contents = File.ReadAllText(appPath)
        File.WriteAllText(projectLocation & "\PHPDoc\document.html", contents)
    End Sub
    Private Sub createMenus()
        listOfMenus = ""
        Dim appPath As String = My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\menus.html"
        Dim contents As String = File.ReadAllText(appPath)
        recursiveMenu(projectLocation, projectLocation, 1)
        ' Menu markup is built with single-quoted attributes and switched to double quotes in one
        ' pass before it replaces {menus}.
        listOfMenus = listOfMenus.Replace("'", Chr(34))
        File.WriteAllText(projectLocation & "\PHPDoc\menus.html", Replace(contents, "{menus}", listOfMenus))
    End Sub
    Private Sub createFiles()
        ' The root folder's pages go straight into PHPDoc\files, so it is created first.
        Directory.CreateDirectory(projectLocation & "\PHPDoc\files")
        recursiveFiles(projectLocation)
    End Sub
    ''' <summary>
    ''' Appends nested list markup for folderName at depth nodeLevel, 1 being the root. A folder's
    ''' PHP files are listed by each child call, which reads parentFolderName's files and first
    ''' removes any identical earlier entry, so they end up once, under the last child. A folder
    ''' without subfolders gets an extra call with itself as parent, whose folder item is hidden and
    ''' which lists that folder's own files.
    ''' </summary>
    Private Sub recursiveMenu(ByVal folderName As String, ByVal parentFolderName As String, ByVal nodeLevel As Integer)
        Dim line As String = ""
        ' Level 2 opens a top-level list with the menus class; deeper levels add a tab-indented
        ' plain list. The anchor is the relative path, e.g. "#\A\B".
        If nodeLevel > 1 Then
            If nodeLevel = 2 Then
                line = line & "<ul class='menus'>" & vbCrLf
                line = line & "<li class='folder'><img src='images/plus.png' /> <a href='#" & Replace(folderName, projectLocation, "") & "'>" & baseName(folderName) & "</a>" & vbCrLf
            Else
                line = line & vbTab & "<ul>" & vbCrLf
                line = line & vbTab & "<li class='folder'><img src='images/plus.png' /> <a href='#" & Replace(folderName, projectLocation, "") & "'>" & baseName(folderName) & "</a>" & vbCrLf
            End If
        End If
        ' In the extra self-parented call the folder item is swapped for a hidden item, so the
        ' folder is not shown twice.
        If folderName = parentFolderName Then
            line = Replace(line, "<li class='folder'><img src='images/plus.png' /> <a href='#" & Replace(folderName, projectLocation, "") & "'>" & baseName(folderName) & "</a>", "<li style='display:none;'>")
        End If
        listOfMenus = listOfMenus & line
        For Each subFolder In Directory.GetDirectories(folderName)
            ' A folder named PHPDoc is skipped at any depth, so the output folder is not
            ' documented.
            If Not baseName(subFolder) = "PHPDoc" Then
                lastSubfolder = subFolder
                recursiveMenu(subFolder, folderName, nodeLevel + 1)
            End If
        Next
        If nodeLevel > 1 Then
            ' The extra call runs when no subfolder changed lastSubfolder; inside it the parent
            ' check fails, so it does not repeat itself.
            If lastSubfolder = folderName And Not parentFolderName = folderName Then recursiveMenu(folderName, folderName, nodeLevel + 1)
        End If
        If nodeLevel = 2 Then
            listOfMenus = listOfMenus & "</li>" & vbCrLf
        ElseIf nodeLevel > 2 Then
            listOfMenus = listOfMenus & vbTab & "</li>" & vbCrLf
        End If
        Dim getDocpath As String = ""
        Dim fullFile As String()
        ' The root lists its own files; every other level reads its parent's files. Level 2 reads
        ' the root's files but matches neither branch below, so root files appear once, from level
        ' 1.
        If nodeLevel = 1 Then
            fullFile = Directory.GetFiles(folderName)
            getDocpath = folderName
        Else
            fullFile = Directory.GetFiles(parentFolderName)
            getDocpath = parentFolderName
        End If
        For Each filePath In fullFile
            ' A file counts as PHP if its extension starts with ".php", as ".php5" does.
            If Path.GetExtension(filePath).StartsWith(".php") Then
                If nodeLevel > 2 Then
                    ' Example: A holds a.php and leaf subfolders B and C. The calls for B and C
                    ' both read A's files, C's removes B's copy, and a.php is listed under C with
                    ' href "files\A\a.html", the path createDocFileContent writes.
                    listOfMenus = Replace(listOfMenus, "<li class='file'><a href='" & Replace(getDocpath, projectLocation, "files") & "\" & baseName(filePath).Replace(".php", ".html") & "' target='documents'>" & baseName(filePath) & "</a></li>", "")
                    listOfMenus = listOfMenus & "<li class='file'><a href='" & Replace(getDocpath, projectLocation, "files") & "\" & baseName(filePath).Replace(".php", ".html") & "' target='documents'>" & baseName(filePath) & "</a></li>" & vbCrLf
                ElseIf nodeLevel = 1 Then
                    ' Each root file gets its own list, e.g. href "files\index.html".
                    listOfMenus = Replace(listOfMenus, "<ul><li class='file'><a href='" & Replace(getDocpath, projectLocation, "files") & "\" & baseName(filePath).Replace(".php", ".html") & "' target='documents'>" & baseName(filePath) & "</a></li></ul>", "")
                    listOfMenus = listOfMenus & "<ul><li class='file'><a href='" & Replace(getDocpath, projectLocation, "files") & "\" & baseName(filePath).Replace(".php", ".html") & "' target='documents'>" & baseName(filePath) & "</a></li></ul>" & vbCrLf
                End If
            End If
        Next
        If nodeLevel = 2 Then
            listOfMenus = listOfMenus & "</ul>" & vbCrLf
        ElseIf nodeLevel > 2 Then
            listOfMenus = listOfMenus & vbTab & "</ul>" & vbCrLf
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the project tree under PHPDoc\files and writes one page per PHP file, e.g.
    ''' "C:\p\A\a.php" goes into "PHPDoc\files\A".
    ''' </summary>
    Private Sub recursiveFiles(ByVal folderName As String)
        Dim fullFile = Directory.GetFiles(folderName)
        For Each filePath In fullFile
            Dim saveFileName As String = projectLocation & "\PHPDoc\files" & Replace(folderName, projectLocation, "")
            If Path.GetExtension(filePath).StartsWith(".php") Then
                createDocFileContent(filePath, saveFileName)
            End If
        Next
        For Each subFolder In Directory.GetDirectories(folderName)
            If Not baseName(subFolder) = "PHPDoc" Then
                Dim saveFileName As String = projectLocation & "\PHPDoc\files" & Replace(subFolder, projectLocation, "")
                ' The mirror folder is made before descending, because pages are written into it
                ' without creating it.
                If Not Directory.Exists(saveFileName) Then
                    Directory.CreateDirectory(saveFileName)
                End If
                recursiveFiles(subFolder)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds one HTML page from a PHP file. Lines are classified by the If chain in order:
    ''' doc-comment start, comment body, comment end, class, var, var continuation, function. Lines
    ''' that fit none are left out. Declarations add a link to TOC and an anchored, colored copy to
    ''' lines.
    ''' </summary>
    Private Sub createDocFileContent(ByVal fileName As String, ByVal location As String)
        Dim TOC As String = ""
        Dim documentStart = False
        Dim lines As String = ""
        Dim commentCheck = ""
        Dim commentOpen = False
        ' True while a var declaration continues onto lines without ";".
        Dim isVar = False
        Dim cid As String
        For Each s As String In File.ReadAllLines(fileName)
            Dim fullLine As String = s
            If Not fullLine.IndexOf("*//") = -1 Then
                commentCheck = Trim(Replace(fullLine, "*", "")) & vbCrLf
            ElseIf Not fullLine.IndexOf("* //") = -1 Then
                commentCheck = Trim(Replace(fullLine, "* ", "")) & vbCrLf
            End If

            If Not fullLine.IndexOf("/**") = -1 Then
                Dim testingPattern As String = "([a-zA-Z0-9$.=""'\[]+)/\*\*"
                Dim checker As Match = Regex.Match(fullLine, testingPattern)
                If Not checker.Success Then
                    If documentStart Then
                        ' After the first class, doc comments are indented like the members.
                        lines = lines & "<div style=""padding-left:80px;"" class=""commented-out"">" & fullLine & vbCrLf
                    Else
                        lines = lines & "<div class=""commented-out"">" & fullLine & vbCrLf
                    End If
                    commentOpen = True
                End If
            ElseIf Not fullLine.IndexOf("* ") = -1 And fullLine.IndexOf(";") = -1 And commentOpen Then
                ' Angle brackets become single guillemets, so tags in comments show as text.
                lines = lines & fullLine.Replace("<", "&lsaquo;").Replace(">", "&rsaquo;") & vbCrLf
            ElseIf Not fullLine.IndexOf("*/") = -1 And commentOpen Then
                lines = lines & fullLine & "</div>" & vbCrLf
                commentOpen = False
            ElseIf Not fullLine.IndexOf("class ") = -1 And fullLine.IndexOf("(") = -1 And fullLine.IndexOf("$") = -1 Then
                ' The class name is the token after "class ". Example: "abstract class Foo extends
                ' Bar" gives "class Foo" and the anchor "classFoo".
                Dim getClassName As String = "class " & fullLine.Substring(fullLine.IndexOf("class ")).Split(" ")(1).Replace(vbTab, "")
                If commentCheck.Length > 0 Then
                    TOC = TOC & commentCheck
                    commentCheck = ""
                End If
                TOC = TOC & "<a href=""#" & getClassName.Replace(" ", "") & """>" & getClassName & "</a>" & vbCrLf
                fullLine = Replace(fullLine, "class ", "<span style=""color:blue;"">class </span>")
                fullLine = Replace(fullLine, "extends ", "<span style=""color:blue;"">extends </span>")
                fullLine = "<div class=""highlite"">" & fullLine & "</div>"
                ' The anchor name equals the TOC href, both with spaces removed, e.g. "classFoo".
                lines = lines & "<a name=""" & getClassName.Replace(" ", "") & """></a>" & fullLine & vbCrLf & vbCrLf
                documentStart = True
            ElseIf Not fullLine.IndexOf("var $") = -1 And fullLine.IndexOf("*") = -1 Then
                ' As with doc comments, a token character right before "var" makes the line be
                ' skipped.
                Dim testingPattern As String = "([a-zA-Z0-9$.='\[]+)var"
                Dim checker As Match = Regex.Match(fullLine, testingPattern)
                If Not checker.Success Then
                    Dim getVar As String = fullLine.Split(";")(0).Replace(vbTab, "")
                    isVar = True
                    ' Example: "var $a = array(" has no ";", so isVar stays True and later lines
                    ' go to the continuation branch until one holds ";".
                    If Not fullLine.IndexOf(";") = -1 Then isVar = False
                    ' The whole line is kept, so the anchor includes the value: "var $n = 1;"
                    ' gives "var$n=1;".
                    cid = fullLine.Replace(vbTab, "")
                    TOC = TOC & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<a href=""#" & cid.Replace(" ", "") & """>" & replaceWhiteSpace(getVar, "var") & "</a>" & vbCrLf
                    ' Double quotes become &quot; before phpColored, whose inserted span
                    ' attributes use real double quotes.
                    fullLine = phpColored(fullLine.Replace("""", "&quot;"))
                    If Not fullLine.IndexOf("private") = -1 Then
                        fullLine = Replace(fullLine, "var ", "<span style=""color:blue;"">var </span>")
                        fullLine = Replace(fullLine, "private ", "<span style=""color:red;"">private </span>")
                    Else
                        fullLine = Replace(fullLine, "var ", "<span style=""color:blue;"">var </span>")
                    End If
                    fullLine = "<div class=""highlite"">" & fullLine & "</div>"
                    ' An unfinished declaration gets no line break, so its continuation divs
                    ' follow it directly.
                    If isVar Then
                        lines = lines & "<div style=""padding-left:80px;""><a name=""" & cid.Replace(" ", "") & """></a>" & fullLine & "</div>"
                    Else
                        lines = lines & "<div style=""padding-left:80px;""><a name=""" & cid.Replace(" ", "") & """></a>" & fullLine & "</div>" & vbCrLf & vbCrLf
                    End If
                End If
            ElseIf isVar Then
                If Not fullLine.IndexOf(";") = -1 Then isVar = False
                fullLine = phpColored(fullLine.Replace("""", "&quot;"))
                lines = lines & "<div style=""padding-left:80px;"">" & fullLine & "</div>"
            ElseIf Not fullLine.IndexOf("function ") = -1 And fullLine.IndexOf("*") = -1 And fullLine.IndexOf(";") = -1 Then
                ' Excluding "*" and ";" keeps comment text and bodiless declarations out. The text
                ' before "(" names the anchor: "public function foo($a)" gives
                ' "publicfunctionfoo".
                Dim getFunction As String = fullLine.Split("(")(0).Replace(vbTab, "")
                If commentCheck.Length > 0 Then
                    TOC = TOC & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & commentCheck
                    commentCheck = ""
                End If
                TOC = TOC & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<a href=""#" & getFunction.Replace(" ", "") & """>" & replaceWhiteSpace(getFunction, "function") & "</a>" & vbCrLf
                fullLine = phpColored(fullLine.Replace("""", "&quot;"))
                If Not fullLine.IndexOf("private") = -1 Then
                    fullLine = Replace(fullLine, "function ", "<span style=""color:blue;"">function </span>")
                    fullLine = Replace(fullLine, "private ", "<span style=""color:red;"">private </span>")
                Else
                    fullLine = Replace(fullLine, "function ", "<span style=""color:blue;"">function </span>")
                End If
                fullLine = "<div class=""highlite"">" & fullLine & "</div>"
                lines = lines & "<div style=""padding-left:80px;""><a name=""" & getFunction.Replace(" ", "") & """></a>" & fullLine & "</div>" & vbCrLf & vbCrLf
            End If
        Next
        ' Every "{" is dropped, removing braces that trail class and function lines.
        TOC = Replace(TOC, "{", "")
        TOC = Replace(TOC, vbCrLf, "<br/>" & vbCrLf)
        lines = Replace(lines, "{", "")
        ' Line breaks become <br/> only after all parts are joined, including those inside comment
        ' divs.
        lines = Replace(lines, vbCrLf, "<br/>" & vbCrLf)
        lines = lines & "<div style=""bottom: 5px; position: fixed;"" id=""top""><a href=""#topX"">Top</a></div>"
        Dim document As String = "<div class=""main"">" & TOC & "<br/><br/><br/><br/>" & lines & "</div>"
        Dim header As String = File.ReadAllText(My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\document.header.html")
        Dim script As String = File.ReadAllText(My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\script.js")
        ' When the assembled page is 730 characters or shorter, the outline is replaced by the
        ' whole escaped, colored source. Its line ends become <br>, so phpColored's "//" pattern,
        ' which stops at "<", colors a comment only to the end of its line.
        If document.Length <= 730 Then document = htmlColored(phpColored(File.ReadAllText(fileName).Replace("<", "&lt;").Replace(">", "&gt;").Replace(vbCrLf, "<br>").Replace(vbLf, "<br>").Replace("""", "&quot;")))
        ' ".php" becomes ".html" exactly as in the menu links, so "a.php5" is written as "a.html5"
        ' and the link still matches.
        File.WriteAllText(location & "\" & baseName(fileName).Replace(".php", ".html"), header & vbCrLf & document & vbCrLf & script)
    End Sub
    ''' <summary>
    ''' This removes the leading whitespace. Example: "    protected function foo" becomes
    ''' "protected function foo".
    ''' </summary>
    Private Function replaceWhiteSpace(ByRef text As String, ByRef name As String) As String
        ' Leading whitespace is removed only when "private", "public" or name follows later in the
        ' text; because text is ByRef, the caller's variable is trimmed too.
        If Not text.IndexOf("private") = -1 Then
            text = Regex.Replace(text, "^([\s]+)(?=.*private)", "")
        ElseIf Not text.IndexOf("public") = -1 Then
            text = Regex.Replace(text, "^([\s]+)(?=.*public)", "")
        Else
            text = Regex.Replace(text, "^([\s]+)(?=.*" & name & ")", "")
        End If

        Return text
    End Function
    Private Function phpColored(ByRef content As String) As String
        If String.IsNullOrEmpty(content) Then
            Return content
        End If

        content = Regex.Replace(content, "//([^<>]*)", "<span class=""commented-out"">//$1</span>")
        content = Replace(content, "http:<span class=""commented-out"">//", "http:<span>//")
        content = Replace(content, "require ", "<span style=""color:blue;"">require </span>")
        content = Replace(content, "new ", "<span style=""color:blue;"">new </span>")

        ' Example: "$name" becomes a colored "$" followed by a colored "name".
        content = Regex.Replace(content, "\$([a-zA-Z0-9_]+)", "<span style=""color:#0000FF;"">$</span><span style=""color:#008080;"">$1</span>")
        content = Regex.Replace(content, "\'([a-zA-Z0-9\-:\(\).,/_<>\s]+)\'", "<span style=""color:#FF00FF;"">'$1'</span>")
        ' Double-quoted strings arrive as &quot;...&quot; and are shown between single quotes.
        ' These patterns need at least one character, so the empty pairs are colored by the lines
        ' below.
        content = Regex.Replace(content, "&quot;([a-zA-Z0-9\-:\(\).,/_<>\s]+)&quot;", "<span style=""color:#FF00FF;"">'$1'</span>")
        content = Replace(content, "''", "<span style=""color:#FF00FF;"">''</span>")
        content = Replace(content, "&quot;&quot;", "<span style=""color:#FF00FF;"">&quot;&quot;</span>")
        content = Replace(content, "array()", "<span style=""color:#0000FF;"">array()</span>")

        ' The spellings with and without a space after "=" do not overlap, so nothing is wrapped
        ' twice.
        content = Replace(content, "=true", "<span style=""color:#0000FF;"">=true</span>")
        content = Replace(content, "=false", "<span style=""color:#0000FF;"">=false</span>")
        content = Replace(content, "=null", "<span style=""color:#0000FF;"">=null</span>")
        content = Replace(content, "= true", "<span style=""color:#0000FF;"">= true</span>")
        content = Replace(content, "= false", "<span style=""color:#0000FF;"">= false</span>")
        content = Replace(content, "= null", "<span style=""color:#0000FF;"">= null</span>")

        Return content
    End Function
    Private Function htmlColored(ByRef content As String) As String
        If String.IsNullOrEmpty(content) Then
            Return content
        End If

        Return content
    End Function
    ''' <summary>
    ''' This returns the text after the last backslash or slash. Example: "C:\p\lib\a.php" gives "a.php", and
    ''' a path ending in "\" gives an empty string.
    ''' </summary>
    Private Function baseName(ByVal fullName) As String
        Dim basePart() As String = Split(Replace(fullName, "/", "\"), "\")
        Return basePart(basePart.Length - 1)
    End Function
    Private Function fileTagName(ByVal fullName) As String
        ' Example: "C:\p\a.tar.gz" gives "gz"; a name without a dot comes back whole.
        Dim basePart() As String = Split(baseName(fullName), ".")
        Return basePart(basePart.Length - 1)
    End Function
End Class
End Namespace
