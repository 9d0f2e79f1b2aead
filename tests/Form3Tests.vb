''' <summary>
''' Checks Form3, the editor for the doc comment of one declaration in lib/Shop.php. Open sets the
''' file, the project folder and the declaration line before Show, both trimmed and raw, the same
''' way Form2 passes them. The tests cover loading the existing comment, one link for each
''' parameter, the tag list, the help label and the clear button. They also check that saving writes
''' the comment above the declaration with its indentation, replaces a comment written earlier, and
''' leaves a dated backup.
''' </summary>
Public Class Form3Tests
    Private Shared Function Open(project As TestProject, line As String) As Form3
        Dim form As New Form3 With {.fileName = project.PathOf("lib", "Shop.php"), .folderLocation = project.Folder,
                                    .fileLineString = line.Trim(), .fileLineStringPure = line}
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub ShowsTheDocCommentAndALinkForEachParameter()
        Dim project As New TestProject()
        Using form = Open(project, "    public function add($name, $price) {")
            ' The comment's indentation is removed in the editor, so "     * Adds an item." shows
            ' as "* Adds an item.".
            Assert.Equal("/**|* Adds an item.|* @param string $name|*/", Join(form.RichTextBox1.Lines, "|"))
            ' One link is shown for each $-prefixed parameter in the signature.
            Assert.Equal({"$name", "$price"}, (From c As Control In form.Panel1.Controls Select c.Text).ToArray())
        End Using
        Using form = Open(project, "    private function recount() {")
            ' The line above recount is a closing brace, not the end of a comment, so the editor
            ' stays empty.
            Assert.Equal("", form.RichTextBox1.Text)
        End Using
        Using form = Open(project, "    abstract protected function check($id);")
            ' A signature ending in a semicolon still yields its parameter link.
            Assert.Equal({"$id"}, (From c As Control In form.Panel1.Controls Select c.Text).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ParameterLinksTagsAndClearEditTheComment()
        Dim project As New TestProject()
        Using form = Open(project, "    public function add($name, $price) {")
            form.clearBtn.PerformClick()
            Assert.Equal("", form.RichTextBox1.Text)
            form.ListBox2.SelectedItem = "return"
            Assert.Equal("Help @return", form.help.Text)
            Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            ' OnMouseDoubleClick is protected, so reflection raises it. The double click inserts
            ' "@return " for the selected tag.
            GetType(Control).GetMethod("OnMouseDoubleClick", flags).Invoke(form.ListBox2, {New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)})
            Assert.Equal("@return ", form.RichTextBox1.Text)
            ' The caret is moved to the end, so the parameter link inserts its text after "@return
            ' ".
            form.RichTextBox1.Select(form.RichTextBox1.TextLength, 0)
            Dim link = form.Panel1.Controls.Cast(Of LinkLabel)().First()
            ' Clicking the $name link inserts "@param Type $name" at the caret.
            GetType(LinkLabel).GetMethod("OnLinkClicked", flags).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
            Assert.Equal("@return @param Type $name", form.RichTextBox1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheCommentAboveTheDeclarationAndBacksTheFileUp()
        Dim project As New TestProject()
        Using form = Open(project, "    public function add($name, $price) {")
            form.RichTextBox1.Text = "/**" & vbLf & "* Adds one item." & vbLf & "*/"
            form.save.PerformClick()
        End Using
        Using form = Open(project, "    private function recount() {")
            form.RichTextBox1.Text = "Counts again."
            form.save.PerformClick()
        End Using
        Using form = Open(project, "    abstract protected function check($id);")
            ' The second save must replace the comment from the first save rather than add a
            ' second one.
            For Each comment In {"Checks.", "Checks the id."}
                form.RichTextBox1.Text = comment
                form.save.PerformClick()
            Next
        End Using
        ' Each saved comment line is indented to match its declaration, four spaces here, and the
        ' original "     * " lines above add are replaced.
        Assert.Equal({"<?php", "class Shop {", "    var $items;", "    private var $total;", "    /**", "    * Adds one item.", "    */",
                      "    public function add($name, $price) {", "    }", "    /**", "    * Counts again.", "    */", "    private function recount() {", "    }",
                      "    /**", "    * Checks the id.", "    */", "    abstract protected function check($id);", "}"},
                     File.ReadAllLines(project.PathOf("lib", "Shop.php")))
        ' The dated copy under PHPDoc\orig holds the comment written by the first save.
        Assert.Contains("    * Adds one item.", File.ReadAllText(project.PathOf("PHPDoc", "orig", Date.Now.ToString("dd.MM.yyyy"), "lib", "Shop.php")))
    End Sub
End Class
