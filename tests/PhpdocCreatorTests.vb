''' <summary>
''' Runs the whole path from Form1's Next to Form2's createDocument button, then checks the HTML
''' written under PHPDoc. The WhenModal handler runs while Form2 is modal: it removes PHPDoc\files
''' and clicks createDocument, recording any exception instead of letting it escape the timer tick.
''' The test then checks the index page title, the menu entries for folders and PHP files, each PHP
''' file's page with its declaration anchors, and the files tree that mirrors the project folders.
''' </summary>
Public Class PhpdocCreatorTests
    <Fact>
    Public Sub CreateDocumentWritesThePages()
        Dim project As New TestProject()
        Dim shown As Form2 = Nothing
        Dim failure As Exception = Nothing
        TestProject.WhenModal(Of Form2)(Sub(f)
                                            shown = f
                                            ' Pages are written again after the PHPDoc\files folder is removed.
                                            Directory.Delete(project.PathOf("PHPDoc", "files"), True)
                                            ' Record.Exception returns the thrown exception, or
                                            ' Nothing if the click completes.
                                            failure = Record.Exception(Sub() f.createDocument.PerformClick())
                                        End Sub)
        Using form As New Form1()
            form.Show()
            ' Index 0 is "shop", the only entry in the store.
            form.projectList.SelectedIndex = 0
            form.step2.PerformClick()
        End Using
        shown.Dispose()
        ' Opening index.html, the last step, fails on Mono, after the pages are written.
        Assert.IsType(Of ComponentModel.Win32Exception)(failure)
        Assert.Contains("<title>shop</title>", File.ReadAllText(project.PathOf("PHPDoc", "index.html")))
        Assert.True(File.Exists(project.PathOf("PHPDoc", "document.html")))
        Dim menus As String = File.ReadAllText(project.PathOf("PHPDoc", "menus.html"))
        For Each entry In {">lib</a>", ">sub</a>", ">Shop.php</a>", ">util.php</a>", ">index.php</a>"}
            Assert.Contains(entry, menus)
        Next
        ' The menu leaves out the PHPDoc folder and the files that are not PHP.
        Assert.DoesNotContain("PHPDoc", menus)
        Assert.DoesNotContain("notes.txt", menus)
        Dim shop As String = File.ReadAllText(project.PathOf("PHPDoc", "files", "lib", "Shop.html"))
        ' Anchor names are the declaration words with the spaces removed, so "public function add"
        ' becomes "publicfunctionadd".
        For Each entry In {"<a href=""#classShop"">class Shop</a>", "<a href=""#publicfunctionadd"">public function add</a>",
                           "<a name=""privatefunctionrecount""></a>", "     * Adds an item.", "<style>"}
            Assert.Contains(entry, shop)
        Next
        Assert.True(File.Exists(project.PathOf("PHPDoc", "files", "lib", "sub", "util.html")))
        ' The PHPDoc folder itself gets no pages under files.
        Assert.False(Directory.Exists(project.PathOf("PHPDoc", "files", "PHPDoc")))
    End Sub
End Class
