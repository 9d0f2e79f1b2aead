' Generates an HTML documentation site for a PHP project inside a PHPDoc folder under
' projectLocation. docCreator runs four stages in strict order: it copies the index and document
' templates, builds a nested folder and file menu from the project tree, and writes one HTML page
' per PHP file into a mirrored PHPDoc\files tree. It then opens the index page. Templates are read
' from the application directory, and the stages fill placeholders or append fixed template text.
' The menu stage builds its markup in the listOfMenus and lastSubfolder fields, and folders named
' PHPDoc are skipped whenever the tree is walked.
Imports System
Imports System.Threading.Tasks


Namespace PHPDoc
Public Class phpdocCreator

    ''' <summary>
    ''' Root folder of the PHP project; set it before docCreator. Its PHPDoc subfolder must already
    ''' exist, because the first stages write there without creating it.
    ''' </summary>
    Public projectLocation As String = ""
    ''' <summary>
    ''' Menu markup that recursiveMenu appends to; createMenus clears it at the start of each run.
    ''' </summary>
    Private listOfMenus As String = ""
    ''' <summary>
    ''' Last folder that recursiveMenu descended into. After a folder's subfolder loop it still
    ''' equals that folder only when the folder had no subfolders to visit.
    ''' </summary>
    Private lastSubfolder As String = ""

    Public Sub docCreator()
        Form2.ProgressBar1.Value = 0
        Form2.ProgressBar1.PerformStep()

        ' Each stage runs on a worker task but is waited on before the next starts, so the stages
        ' run in order and docCreator blocks its caller until all finish; the progress bar is
        ' touched only on the calling thread.
        Dim index As Task = Task.Run(Sub() createIndex())
        index.Wait()

        Form2.ProgressBar1.PerformStep()
        Dim documents As Task = Task.Run(Sub() createDocument())
        documents.Wait()

        Form2.ProgressBar1.PerformStep()
        Dim menus As Task = Task.Run(Sub() createMenus())
        menus.Wait()


        Form2.ProgressBar1.PerformStep()
        Dim files As Task = Task.Run(Sub() createFiles())
        files.Wait()

        Form2.ProgressBar1.PerformStep()
        ' Opened only after every stage, so the menu and pages it links to already exist.
        Process.Start(projectLocation & "\PHPDoc\index.html")
    End Sub

    Private Sub createIndex()

        Dim htmlContent As String
        ' Templates sit beside the executable, except that a "\bin\debug" or "\bin\Debug" suffix
        ' is stripped, e.g. "X\bin\Debug" gives "X\index.html".
        Dim fileLocation As String = My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\index.html"

        htmlContent = System.IO.File.ReadAllText(fileLocation)

        System.IO.File.WriteAllText(projectLocation & "\PHPDoc\index.html", htmlContent)

    End Sub

    Private Sub createDocument()

        Dim htmlContent As String
        Dim fileLocation As String = My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\document.html"

        htmlContent = System.IO.File.ReadAllText(fileLocation)

        System.IO.File.WriteAllText(projectLocation & "\PHPDoc\document.html", htmlContent)

    End Sub

    Private Sub createMenus()
        listOfMenus = ""

        Dim htmlContent As String
        Dim fileLocation As String = My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\menus.html"

        htmlContent = System.IO.File.ReadAllText(fileLocation)

        ' Starts at level 1 with folder equal to parent; level 1 emits no folder entry, only the
        ' root's own PHP file links.
        recursiveMenu(projectLocation, projectLocation, 1)

        ' The menu is built with single-quoted attributes and converted here, so any apostrophe in
        ' a folder or file name also becomes a double quote.
        listOfMenus = listOfMenus.Replace("'", Chr(34))
        ' The template's "{menus}" placeholder receives the whole list.
        System.IO.File.WriteAllText(projectLocation & "\PHPDoc\menus.html", Replace(htmlContent, "{menus}", listOfMenus))

    End Sub

    Private Sub createFiles()
        ' The root folder's pages go straight into PHPDoc\files, so it is created first.
        System.IO.Directory.CreateDirectory(projectLocation & "\PHPDoc\files")
        recursiveFiles(projectLocation)
    End Sub

    ''' <summary>
    ''' nodeLevel 1 is the root, 2 its direct subfolders, and deeper levels are tab-indented. A call
    ''' opens a ul and folder li (from level 2), recurses into subfolders, closes the li, then lists
    ''' the PHP files of parentFolderName, so a folder's files come from its children's calls.
    ''' </summary>
    Private Sub recursiveMenu(ByVal folderName As String, ByVal parentFolderName As String, ByVal nodeLevel As Integer)
        Dim menusString As String = ""
        If nodeLevel > 1 Then
            If nodeLevel = 2 Then
                menusString &= "<ul class='menus'>" & vbCrLf
                menusString &= "<li class='folder'><img src='images/plus.png' /> <a href='#" & Replace(folderName, projectLocation, "") & "'>" & baseName(folderName) & "</a>" & vbCrLf
            Else
                menusString &= vbTab & "<ul>" & vbCrLf
                menusString &= vbTab & "<li class='folder'><img src='images/plus.png' /> <a href='#" & Replace(folderName, projectLocation, "") & "'>" & baseName(folderName) & "</a>" & vbCrLf
            End If
        End If

        If folderName = parentFolderName Then
            ' Only the extra self call made for a leaf folder reaches this; its label becomes a
            ' hidden li so the leaf's files nest without a second visible label.
            menusString = Replace(menusString, "<li class='folder'><img src='images/plus.png' /> <a href='#" & Replace(folderName, projectLocation, "") & "'>" & baseName(folderName) & "</a>", "<li style='display:none;'>")
        End If

        listOfMenus &= menusString

        Dim folders As String() = System.IO.Directory.GetDirectories(folderName)
        Dim folderFullName As String

        For Each folderFullName In folders
            ' Any folder named PHPDoc, at any depth, is skipped so the generated output is not
            ' itself listed.
            If baseName(folderFullName) <> "PHPDoc" Then
                lastSubfolder = folderFullName
                recursiveMenu(folderFullName, folderName, nodeLevel + 1)
            End If
        Next

        If nodeLevel > 1 Then
            ' True only when this folder had no subfolders to visit and this is not already the
            ' self call. The self call, with parent equal to folder, lists this leaf's own files,
            ' e.g. leaf "P\lib" at level 2 gets a hidden level-3 entry listing P\lib's PHP files.
            If lastSubfolder = folderName And parentFolderName <> folderName Then
                recursiveMenu(folderName, folderName, nodeLevel + 1)
            End If
        End If
        If nodeLevel = 2 Then
            listOfMenus &= "</li>" & vbCrLf
        ElseIf nodeLevel > 2 Then
            listOfMenus &= vbTab & "</li>" & vbCrLf
        End If

        Dim files As String()
        Dim fileFullName As String
        Dim currentFolder As String = ""

        ' The root lists its own files; every deeper call lists its parent's files, and level 2
        ' lists none.
        If nodeLevel = 1 Then
            files = System.IO.Directory.GetFiles(folderName)
            currentFolder = folderName
        Else
            files = System.IO.Directory.GetFiles(parentFolderName)
            currentFolder = parentFolderName
        End If


        For Each fileFullName In files
            ' A file counts as PHP if its extension starts with ".php".
            If System.IO.Path.GetExtension(fileFullName).StartsWith(".php") Then
                If nodeLevel > 2 Then
                    ' Each child lists its parent's files again; removing an earlier identical
                    ' link first keeps one copy, after the last child. Example: project "P",
                    ' folder "P\lib", file "a.php" gives "files\lib\a.html", the page
                    ' recursiveFiles writes.
                    listOfMenus = Replace(listOfMenus, "<li class='file'><a href='" & Replace(currentFolder, projectLocation, "files") & "\" & baseName(fileFullName).Replace(".php", ".html") & "' target='documents'>" & baseName(fileFullName) & "</a></li>", "")
                    listOfMenus &= "<li class='file'><a href='" & Replace(currentFolder, projectLocation, "files") & "\" & baseName(fileFullName).Replace(".php", ".html") & "' target='documents'>" & baseName(fileFullName) & "</a></li>" & vbCrLf
                ElseIf nodeLevel = 1 Then
                    ' Same removal before appending; root links are each wrapped in their own ul.
                    listOfMenus = Replace(listOfMenus, "<ul><li class='file'><a href='" & Replace(currentFolder, projectLocation, "files") & "\" & baseName(fileFullName).Replace(".php", ".html") & "' target='documents'>" & baseName(fileFullName) & "</a></li></ul>", "")
                    listOfMenus &= "<ul><li class='file'><a href='" & Replace(currentFolder, projectLocation, "files") & "\" & baseName(fileFullName).Replace(".php", ".html") & "' target='documents'>" & baseName(fileFullName) & "</a></li></ul>" & vbCrLf
                End If
            End If
        Next

        ' Closes the ul opened at the top of this call.
        If nodeLevel = 2 Then
            listOfMenus &= "</ul>" & vbCrLf
        ElseIf nodeLevel > 2 Then
            listOfMenus &= vbTab & "</ul>" & vbCrLf
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the project tree under PHPDoc\files, e.g. "P\lib\a.php" gets its page at
    ''' "P\PHPDoc\files\lib\a.html".
    ''' </summary>
    Private Sub recursiveFiles(ByVal folderName As String)
        Dim files As String() = System.IO.Directory.GetFiles(folderName)
        Dim fileFullName As String
        Dim folders As String()
        Dim folderFullName As String
        Dim newFolder As String


        For Each fileFullName In files
            If System.IO.Path.GetExtension(fileFullName).StartsWith(".php") Then
                newFolder = projectLocation & "\PHPDoc\files" & Replace(folderName, projectLocation, "")
                createDocFileContent(fileFullName, newFolder)
            End If
        Next

        folders = System.IO.Directory.GetDirectories(folderName)

        For Each folderFullName In folders
            If baseName(folderFullName) <> "PHPDoc" Then
                ' The mirror folder is created before recursing so the child's pages have
                ' somewhere to be written.
                newFolder = projectLocation & "\PHPDoc\files" & Replace(folderFullName, projectLocation, "")
                If System.IO.Directory.Exists(newFolder) = False Then
                    System.IO.Directory.CreateDirectory(newFolder)
                End If
                recursiveFiles(folderFullName)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds an index (phpContent) of class and function links with descriptions, and a body
    ''' (outputHtml) holding only doc-comment lines and class or function declaration lines with
    ''' anchors; all other code lines are dropped.
    ''' </summary>
    Private Sub createDocFileContent(ByVal fileName As String, ByVal location As String)
        Dim phpContent As String = ""
        Dim allFileContent As String() = System.IO.File.ReadAllLines(fileName)
        Dim outputHtml As String = ""
        Dim isInClass As Boolean = False
        Dim descriptionContent As String = ""


        'create php content
        For Each content In allFileContent

            If content.IndexOf("*//") <> -1 Then
                descriptionContent = Trim(Replace(content, "*", "")) & vbCrLf
            ElseIf content.IndexOf("* //") <> -1 Then
                descriptionContent = Trim(Replace(content, "* ", "")) & vbCrLf
            End If

            'create code for html content
            If content.IndexOf("/**") <> -1 Then
                ' isInClass is set at the first class line and never cleared, so every later doc
                ' block in the file is indented.
                If isInClass = True Then
                    outputHtml = outputHtml & "<div style='padding-left:80px;color:green;'>" & content & vbCrLf
                Else
                    outputHtml = outputHtml & "<div style='color:green;'>" & content & vbCrLf
                End If
            ElseIf content.IndexOf("* ") <> -1 And content.IndexOf(";") = -1 Then
                ' Only these inner comment lines are HTML-escaped.
                outputHtml = outputHtml & content.Replace("<", "&lt;").Replace(">", "&gt;") & vbCrLf
            ElseIf content.IndexOf("*/") <> -1 Then
                outputHtml = outputHtml & content & "</div>" & vbCrLf
            ElseIf content.IndexOf("class ") <> -1 And content.IndexOf("(") = -1 And content.IndexOf("$") = -1 Then
                'Class

                Dim className As String = "class " & content.Substring(content.IndexOf("class ")).Split(" ")(1).Replace(vbTab, "")

                If descriptionContent.Length > 0 Then
                    phpContent &= descriptionContent
                    descriptionContent = ""
                End If

                ' Example: "abstract class Foo extends Bar {" gives className "class Foo" and
                ' anchor "classFoo".
                phpContent &= "<a href='#" & className.Replace(" ", "") & "' style='text-decoration:none;'>" & className & "</a>" & vbCrLf
                'end of Class

                content = Replace(content, "class ", "<span style='color:blue;'>class </span>")
                content = Replace(content, "extends ", "<span style='color:blue;'>extends </span>")
                content = "<div class='highlite'>" & content & "</div>"

                'Change in class function
                outputHtml &= "<a name='" & className.Replace(" ", "") & "'></a>" & content & vbCrLf & vbCrLf

                'End of Change in class function

                isInClass = True
            ElseIf content.IndexOf("function ") <> -1 And content.IndexOf("*") = -1 Then
                'Function
                Dim functionName As String = content.Split("(")(0).Replace(vbTab, "")
                ' functionName is the text before the first "(" with tabs removed, so "public
                ' function getName($id) {" yields "public function getName" and anchor
                ' "publicfunctiongetName".
                If descriptionContent.Length > 0 Then
                    phpContent &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & descriptionContent
                    descriptionContent = ""
                End If
                phpContent &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<a href='#" & functionName.Replace(" ", "") & "' style='text-decoration:none;'>" & functionName & "</a>" & vbCrLf
                'End

                If content.IndexOf("private") <> -1 Then
                    content = Replace(content, "function ", "<span style='color:blue;'>function </span>")
                    content = Replace(content, "private ", "<span style='color:red;'>private </span>")
                Else
                    content = Replace(content, "function ", "<span style='color:blue;'>function </span>")
                End If

                content = "<div class='highlite'>" & content & "</div>"

                'Change in class function
                outputHtml &= "<div style='padding-left:80px;'><a name='" & functionName.Replace(" ", "") & "'></a>" & content & "</div>" & vbCrLf & vbCrLf
                'End
            End If
        Next
        ' Applied after building: every "{" is removed, single quotes in markup and PHP code alike
        ' become double quotes, and each line gets a "<br/>".
        phpContent = Replace(phpContent, "{", "")
        phpContent = Replace(phpContent, "'", Chr(34))
        phpContent = Replace(phpContent, vbCrLf, "<br/>" & vbCrLf)

        'outputHtml
        outputHtml = Replace(outputHtml, "{", "")
        outputHtml = Replace(outputHtml, "'", Chr(34))
        outputHtml = Replace(outputHtml, vbCrLf, "<br/>" & vbCrLf)
        ' Appended after the replacements, so its already double-quoted markup gets no "<br/>".
        outputHtml &= "<div style=""top:780px;position:fixed;"" id=""top""><a href=""#topX"">Top</a></div>"
        outputHtml &= System.IO.File.ReadAllText(My.Application.Info.DirectoryPath.Replace("\bin\debug", "").Replace("\bin\Debug", "") & "\script.html")

        'write file content
        System.IO.File.WriteAllText(location & "\" & baseName(fileName).Replace(".php", ".html"), "<div class=""main""><a name=""topX""></a>" & phpContent & "<br/><br/><br/><br/>" & outputHtml & "</div>")
    End Sub

    ''' <summary>
    ''' The parameter is untyped; returns the text after the last backslash, e.g. "P\lib\a.php"
    ''' gives "a.php", and a path ending in a backslash gives an empty string.
    ''' </summary>
    Private Function baseName(ByVal fullName) As String
        Dim names As String() = Split(fullName, "\")
        baseName = names(names.Length - 1)
    End Function
End Class
End Namespace
