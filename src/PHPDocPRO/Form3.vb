Imports System.IO
Imports System.Text.RegularExpressions

Namespace PHPDocPRO
Public Class Form3

    ''' <summary>
    ''' Path of the PHP file read on load and rewritten on save, so it and fileLineString must be
    ''' set before the form is shown.
    ''' </summary>
    Public fileName As String = ""
    ''' <summary>
    ''' Project root: backups go below it in PHPDoc\orig\&lt;day&gt;, and the file's own path
    ''' relative to this root is reproduced there.
    ''' </summary>
    Public folderLocation As String = ""
    Public fileLineString As String = "" 'line where text is clicked.
    Public fileLineStringPure As String = "" 'line where text is clicked but without anything. just a line.

    ''' <summary>
    ''' Tag names offered in ListBox2, split on commas; each name is also the page name the help
    ''' link opens.
    ''' </summary>
    Private tagsList As String = "api,author,category,copyright,deprecated,example,filesource,global,ignore,internal,license,link,method,package,param,property,property-read,property-write,return,see,since,source,subpackage,throws,todo,uses,var,version"
    ''' <summary>
    ''' Guards loadListBoxItems so the tags are added only once even if it runs again.
    ''' </summary>
    Private listboxItemsAdded = False
    Private listboxItemSelected As String = ""
    ''' <summary>
    ''' Zero-based index of the caret's line, refreshed by the RichTextBox1 event handler and read
    ''' when a tag is double-clicked.
    ''' </summary>
    Private richtextboxLineSelected = 0
    Private fileLineStart As Integer = 0 'start position where text should be inserted.
    Private fileLineEnd As Integer = 0 'end position to clear all richtextbox.
    Private keyOne As Boolean = False
    Private keyTwo As Boolean = False

    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' VirtualScreen spans all monitors, so with several screens the form is centred on the
        ' whole desktop rather than on one monitor.
        Dim centerScreen As Double = (SystemInformation.VirtualScreen.Width / 2) - (Me.Width / 2)
        Dim verticalCenter As Double = (SystemInformation.VirtualScreen.Height / 2) - (Me.Height / 2)

        Me.Location = New Point(centerScreen, verticalCenter)
      
        loadListBoxItems()
        Label1.Text = fileLineString
        Me.Text = "PHPDoc - " & fileLineString

        Call label1LinkLabel(fileLineString)

        Dim tempString As String = ""
        Dim doneSearching As Boolean = False
        Dim fileLines As ArrayList = New ArrayList()

        ' The whole file is buffered so it can be walked from the last line upward.
        For Each line In File.ReadLines(fileName)
            fileLines.Add(line)
        Next

        ' Once the declaration matches (doneSearching True), the next boundary above it fixes
        ' fileLineStart. Because i is 0-based, fileLineEnd = i is the 1-based number of the line
        ' just above the declaration. If the same line matches twice with a boundary between, the
        ' earlier occurrence in the file wins because it is assigned last.
        For i As Integer = fileLines.Count - 1 To 0 Step -1
            Dim tempLine As String = fileLines(i)

            ' The line's leading whitespace is removed so the line can match fileLineString.
            If Not tempLine.IndexOf("private") = -1 Then
                tempLine = Regex.Replace(tempLine, "^([\s]+)(?=.*private)", "")
            ElseIf Not tempLine.IndexOf("public") = -1 Then
                tempLine = Regex.Replace(tempLine, "^([\s]+)(?=.*public)", "")
            ElseIf Not tempLine.IndexOf("var $") = -1 Then
                tempLine = Regex.Replace(tempLine, "^([\s]+)(?=.*var)", "")
            Else
                tempLine = Regex.Replace(tempLine, "^([\s]+)(?=.*function)", "")
            End If

            ' A var line is compared without its semicolons.
            If Not tempLine.IndexOf("var $") = -1 Then
                tempLine = Replace(tempLine, ";", "")
            End If

            If Not tempLine.IndexOf("/**") = -1 And doneSearching = True Then
                fileLineStart = i + 1
                doneSearching = False
            ElseIf Not tempLine.IndexOf("}") = -1 And tempLine.IndexOf("*") = -1 And doneSearching = True Then
                fileLineStart = i + 2
                doneSearching = False
            ElseIf Not tempLine.IndexOf("function ") = -1 And tempLine.IndexOf("*") = -1 And doneSearching = True Then
                fileLineStart = i + 2
                doneSearching = False
            ElseIf Not tempLine.IndexOf("class ") = -1 And tempLine.IndexOf("(") = -1 And tempLine.IndexOf("$") = -1 And tempLine.IndexOf("*") = -1 And doneSearching = True Then
                fileLineStart = i + 2
                doneSearching = False
            ElseIf Not tempLine.IndexOf("var $") = -1 And tempLine.IndexOf("*") = -1 And doneSearching = True Then
                fileLineStart = i + 2
                doneSearching = False
            ElseIf Not tempLine.IndexOf("<?") = -1 And tempLine.IndexOf("*") = -1 And doneSearching = True Then
                fileLineStart = i + 2
                doneSearching = False
            End If

            ' Checked after the boundary tests, so the declaration line is never taken as its own
            ' boundary.
            If tempLine = fileLineString And doneSearching = False Then
                fileLineEnd = i
                doneSearching = True
            End If
        Next

        If fileLineStart > fileLineEnd Then
            fileLineStart = fileLineEnd
        End If


        Dim counter As Integer = 1
        doneSearching = False

        ' Counts lines from 1 and copies the inclusive range into tempString. An equal start and
        ' end empties it, so the box starts blank.
        For Each line In File.ReadLines(fileName)

            If fileLineStart = counter And doneSearching = False Then
                doneSearching = True
            End If


            If doneSearching = True Then
                If tempString.Length > 0 Then
                    tempString = tempString & vbNewLine & line
                Else
                    tempString = tempString & line
                End If

                If fileLineStart = fileLineEnd Then
                    tempString = ""
                End If
            End If

            If fileLineEnd = counter And doneSearching = True Then
                doneSearching = False
            End If

            counter = counter + 1
        Next

        tempString = Regex.Replace(tempString, "([\s]+)/\*\*", "/**")
        tempString = Regex.Replace(tempString, "([\s]+)\*", vbNewLine & "*")

        RichTextBox1.Text = tempString.Replace(vbTab, "")

    End Sub

    Private Sub save_Click(sender As Object, e As EventArgs) Handles save.Click

        Dim d As DateTime = DateTime.Now
        ' Backups are grouped by day, so several saves on one day overwrite a single copy.
        Dim dateString As String = d.ToString("dd.MM.yyyy")

        Call makeCopy(fileName, folderLocation & "\PHPDoc\orig\" & dateString)

        Dim indentation As String = ""

        If Not fileLineStringPure.IndexOf("function ") = -1 Then
            ' Keeps only the declaration's indentation. For example, "    public static function
            ' x(" gives four spaces. Every written comment line is prefixed with it.
            indentation = Regex.Match(fileLineStringPure, "^([\s]*)").Value
        ElseIf Not fileLineStringPure.IndexOf("var ") = -1 Then
            ' For var lines "private " is removed and everything before the first "v" is kept, so
            ' "    private var $x;" gives four spaces.
            indentation = fileLineStringPure.Replace("private ", "")
            indentation = indentation.Split("v")(0)
        End If

        Dim tempString As String = RichTextBox1.Text

        If tempString.Length > 0 Then

            If tempString.IndexOf("/**") = -1 And tempString.Length > 0 Then
                tempString = "/**" & vbNewLine
                tempString = tempString & RichTextBox1.Text & vbNewLine
                tempString = tempString & "*/"
            End If

            ' The box uses LF breaks, so splitting on vbLf gives one entry per line. Lines without
            ' any * get "* " so they become comment lines.
            Dim tempStringArray As String() = Split(tempString, vbLf)
            Dim newTextBoxText As String = ""
            Dim newBlock As String = ""

            For Each value As String In tempStringArray

                If value.IndexOf("*") = -1 Then
                    newBlock = newBlock & indentation & "* " & value & vbLf
                    newTextBoxText = newTextBoxText & "* " & value & vbLf
                Else
                    newBlock = newBlock & indentation & value & vbLf
                    newTextBoxText = newTextBoxText & value & vbLf
                End If
            Next

            newBlock = Replace(newBlock, indentation & "*/" & vbLf, "") & indentation & "*/" & vbLf

            newTextBoxText = Replace(newTextBoxText, vbLf & "*/", "") & "*/"
            RichTextBox1.Text = newTextBoxText

            Dim tempCounter As Integer = 1
            Dim fileString As String = ""

            ' Lines outside the range are copied and the range's lines dropped, with newBlock
            ' placed at fileLineStart. With equal start and end that line is kept and the block
            ' follows it, directly above the declaration. With both at 0 no line matches and no
            ' block is inserted.
            For Each line In File.ReadLines(fileName)

                If tempCounter < fileLineStart Or tempCounter > fileLineEnd Then
                    fileString = fileString & line & vbLf
                End If

                If tempCounter = fileLineStart Then

                    If fileLineStart = fileLineEnd Then
                        fileString = fileString & line & vbLf
                        fileString = fileString & newBlock

                    Else
                        fileString = fileString & newBlock
                    End If

                End If

                tempCounter = tempCounter + 1
            Next
            ' Each "?>" followed by a break loses that break, so a file ending in "?>" is written
            ' without a final line break.
            fileString = fileString.Replace("?>" & vbNewLine, "?>").Replace("?>" & vbLf, "?>")

            ' With no block before, the new block starts below the kept line.
            If fileLineStart = fileLineEnd Then fileLineStart = fileLineStart + 1
            fileLineEnd = fileLineStart
            Dim tempTextboxArray As String() = Split(newTextBoxText, vbLf)

            For Each value As String In tempTextboxArray
                fileLineEnd = fileLineEnd + 1
            Next

            fileLineEnd = fileLineEnd - 1

            ' Replaces the whole file, with lines joined by LF whatever the original endings were.
            File.WriteAllText(fileName, fileString)

        End If
    End Sub

    Private Sub closeBtn_Click(sender As Object, e As EventArgs) Handles closeBtn.Click
        Me.Close()
    End Sub

    Private Sub clearBtn_Click(sender As Object, e As EventArgs) Handles clearBtn.Click
        RichTextBox1.Text = ""
        RichTextBox1.Focus()
    End Sub

    Private Sub label1LinkLabel(ByVal fileLineString As String)
        ' Any earlier panel is removed first, so repeated calls leave one row of links; lines
        ' without "function " get no panel.
        Me.Controls.Remove(Panel1)

        If Not fileLineString.IndexOf("function ") = -1 Then

            Panel1 = New System.Windows.Forms.Panel()
            Panel1.Location = New System.Drawing.Point(22, 25)
            Panel1.Name = "Panel1"
            Panel1.Size = New System.Drawing.Size(801, 16)
            Panel1.TabIndex = 6
            Me.Controls.Add(Panel1)

            Dim counter As Integer = 0
            Dim holderString As String = ""
            Dim tempCounter As Integer = 1
            ' Text before the first "(" is dropped and the closing ") {", ");" or ")" removed, so
            ' "function f($a, $b) {" yields $a and $b.
            For Each line As String In fileLineString.Split("(")

                If tempCounter > 1 Then
                    Dim tempLine As String = line & "("
                    tempLine = tempLine.Replace(") {", "){").Replace(");", "){").Replace(")(", "){(")
                    holderString = holderString & tempLine.Replace("){(", "")
                End If

                tempCounter += 1
            Next

            ' Each comma-separated parameter becomes a LinkLabel laid out left to right. counter
            ' advances by the label's auto-sized width plus 15 pixels, and every click goes to
            ' myLink_LinkClicked.
            For Each line As String In holderString.Split(",")
                line = Trim(line)
                LinkLabel1 = New System.Windows.Forms.LinkLabel()
                LinkLabel1.AutoSize = True
                LinkLabel1.Location = New System.Drawing.Point(counter, 1)
                LinkLabel1.Name = "LinkLabel1"
                LinkLabel1.Size = New System.Drawing.Size(59, 13)
                LinkLabel1.TabIndex = 6
                LinkLabel1.TabStop = True
                LinkLabel1.Text = line
                AddHandler LinkLabel1.LinkClicked, New LinkLabelLinkClickedEventHandler(AddressOf myLink_LinkClicked)
                Panel1.Controls.Add(LinkLabel1)
                counter = counter + LinkLabel1.Width + 15
            Next
        End If
    End Sub

    Private Sub myLink_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)

        ' Inserts "@param Type <name>" at the caret. SelectionLength is zeroed first so selected
        ' text is not overwritten, then restored. Find then selects the first "Type" in the whole
        ' box so the placeholder can be typed over; an earlier "Type" in the text would be picked
        ' instead.
        Dim clickedLink As LinkLabel = sender
        Dim textForTextbox As String = clickedLink.Text
        Dim selectedLength As Integer = RichTextBox1.SelectionLength

        RichTextBox1.SelectionLength = 0
        RichTextBox1.SelectedText = "@param Type " & textForTextbox
        RichTextBox1.SelectionLength = selectedLength


        RichTextBox1.Focus()
        RichTextBox1.Find("Type")

    End Sub

    Private Sub makeCopy(ByVal fileToCopy As String, ByVal sDestination As String)

        ' Strips the base name and its separator to get the directory, then removes folderLocation
        ' to leave the relative part. For C:\proj\src\a.php under C:\proj this is \src, so each
        ' level is created and the copy lands in <destination>\src\a.php.
        Dim fileLocation As String = fileToCopy.Remove(fileToCopy.Length - baseName(fileToCopy).Length - 1)
        fileLocation = Replace(fileLocation, folderLocation, "")

        Dim fullpath As String = ""
        For Each part As String In fileLocation.Split("\")
            If (part.Length > 0) Then
                fullpath = fullpath & "\" & part
                IO.Directory.CreateDirectory(sDestination & fullpath)
            End If
        Next

        ' File.Copy without an overwrite flag throws when the target exists, so an older backup is
        ' deleted first.
        If System.IO.File.Exists(sDestination & fileLocation & "\" & baseName(fileToCopy)) Then
            System.IO.File.Delete(sDestination & fileLocation & "\" & baseName(fileToCopy))
        End If
        System.IO.File.Copy(fileToCopy, sDestination & fileLocation & "\" & baseName(fileToCopy))
    End Sub

    ''' <summary>
    ''' Forward slashes become backslashes before splitting, so either separator works; a path
    ''' ending in a separator gives an empty name.
    ''' </summary>
    Private Function baseName(ByVal fullName) As String

        Dim getBase As String() = Split(Replace(fullName, "/", "\"), "\")

        Return getBase(getBase.Length - 1)

    End Function

    Private Sub loadListBoxItems()

        If listboxItemsAdded = False Then
            For Each tag As String In tagsList.Split(",")
                ListBox2.Items.Add(tag)
            Next
        End If

        listboxItemsAdded = True

    End Sub

    ''' <summary>
    ''' Remembers the tag for the help link and shows it in the link's caption.
    ''' </summary>
    Private Sub ListBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox2.SelectedIndexChanged
        listboxItemSelected = ListBox2.SelectedItem.ToString
        help.Text = "Help @" & ListBox2.SelectedItem.ToString

    End Sub

    Private Sub ListBox2_MouseDoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListBox2.MouseDoubleClick

        If ListBox2.SelectedItem Is Nothing Then
            Exit Sub
        End If

        ' An empty box or an empty caret line gets the tag without a leading space; otherwise a
        ' space separates it from existing text.
        If RichTextBox1.Text.Length = 0 Then
            RichTextBox1.SelectedText = "@" & ListBox2.SelectedItem.ToString & " "
        Else
            If RichTextBox1.Lines(Me.richtextboxLineSelected).Length = 0 Then
                RichTextBox1.SelectedText = "@" & ListBox2.SelectedItem.ToString & " "
            Else
                RichTextBox1.SelectedText = " @" & ListBox2.SelectedItem.ToString & " "
            End If
        End If

    End Sub

    ''' <summary>
    ''' Bound to text changes, key presses and clicks, so the stored caret line follows both typing
    ''' and mouse placement.
    ''' </summary>
    Private Sub RichTextBox1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RichTextBox1.TextChanged, RichTextBox1.KeyPress, RichTextBox1.Click
        Dim posCursor As Integer = RichTextBox1.SelectionStart
        Dim lineNo As Integer = RichTextBox1.GetLineFromCharIndex(posCursor)

        richtextboxLineSelected = lineNo
    End Sub

    ''' <summary>
    ''' Opens the selected tag's reference page through the shell's default handler, or the
    ''' documentation index when no tag has been chosen.
    ''' </summary>
    Private Sub help_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles help.LinkClicked
        If (listboxItemSelected.Length > 0) Then
            System.Diagnostics.Process.Start("http://phpdoc.org/docs/latest/references/phpdoc/tags/" & listboxItemSelected & ".html")
        Else
            System.Diagnostics.Process.Start("http://phpdoc.org/docs/latest/index.html")
        End If
    End Sub
End Class
End Namespace
