Public Class Form3Tests
    <Fact>
    Public Sub ShowsTheDocCommentAndALinkForEachParameter()
        Dim line As String = "    public function add($name, $price) {"
        Dim php As String = Path.GetTempFileName()
        File.WriteAllText(php, "<?php" & vbLf & "class Shop {" & vbLf & "    /**" & vbLf & "     * Adds an item." & vbLf &
                          "     * @param string $name" & vbLf & "     */" & vbLf & line & vbLf & "    }" & vbLf & "}" & vbLf)
        Using form As New Form3()
            form.fileName = php
            form.fileLineString = line.Trim()
            form.fileLineStringPure = line
            form.Show()
            Assert.Equal("/**|* Adds an item.|* @param string $name|*/", Join(form.RichTextBox1.Lines, "|"))
            Assert.Equal({"$name", "$price"}, (From c As Control In form.Panel1.Controls Select c.Text).ToArray())
        End Using
    End Sub
End Class
