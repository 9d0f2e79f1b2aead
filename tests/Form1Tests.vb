''' <summary>
''' Drives Form1 through its controls to check four behaviours: it lists the project store, it fills
''' the name, folder and cache-size label when a project is chosen, it refuses Next when a field is
''' empty, and otherwise it stores the project and opens Form2. Each test first builds a
''' TestProject, because that creates the store with a "shop" entry and points PHPDOC_SAVE_LOCATION
''' at it, so Form1 must be created afterwards. A modal window is caught by calling
''' TestProject.WhenModal before the click that shows it, since PerformClick does not return until
''' that window is closed.
''' </summary>
Public Class Form1Tests
    <Fact>
    Public Sub ListsTheStoredProjectsByName()
        Dim project As New TestProject("b")
        ' A second store entry, a.txt, sits beside b.txt, so the list must show both names without
        ' the extension, in the order a, b.
        File.WriteAllText(Path.Combine(project.Store, "a.txt"), project.Folder)
        Using form As New Form1()
            form.Show()
            Assert.Equal({"a", "b"}, form.projectList.Items.Cast(Of String)().ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingAProjectFillsItsNameFolderAndCacheSize()
        Dim project As New TestProject()
        Using form As New Form1()
            form.Show()
            form.projectList.SelectedIndex = 0
            Assert.Equal("shop", form.projectName.Text)
            Assert.Equal(project.Folder, form.projectFolder.Text)
            ' The project has no PHPDoc\orig folder yet, so the cache label stays empty.
            Assert.Equal("", form.Label3.Text)
        End Using
        Directory.CreateDirectory(project.PathOf("PHPDoc", "orig", "day"))
        Using cache As New FileStream(project.PathOf("PHPDoc", "orig", "day", "a.php"), FileMode.Create)
            ' The file holds 3 * 1024 * 1024 = 3,145,728 bytes, which the label reports as 3 MB.
            cache.SetLength(3 * 1024 * 1024)
        End Using
        ' "nocache" points at the lib folder, which has no PHPDoc\orig, so choosing it after
        ' "shop" must clear the label again.
        File.WriteAllText(Path.Combine(project.Store, "nocache.txt"), project.PathOf("lib"))
        Using form As New Form1()
            form.Show()
            form.projectList.SelectedItem = "shop"
            Assert.Equal("Cache folder size ""PHPDoc\orig"": 3 MB", form.Label3.Text)
            form.projectList.SelectedItem = "nocache"
            Assert.Equal("", form.Label3.Text)
        End Using
    End Sub

    <Fact>
    Public Sub NextWithoutNameOrFolderSaysSoAndStoresNothing()
        Dim project As New TestProject()
        Using form As New Form1()
            form.Show()
            ' Two rejected cases: an empty name with a valid folder, and a name with an empty
            ' folder.
            For Each entry In {({"", project.Folder}), ({"new", ""})}
                form.projectName.Text = entry(0)
                form.projectFolder.Text = entry(1)
                Dim said As Form = Nothing
                ' Any modal Form counts here, and it must not be Form2, so the window that reports
                ' the problem is checked rather than the next step.
                TestProject.WhenModal(Of Form)(Sub(f) said = f)
                form.step2.PerformClick()
                Assert.NotNull(said)
                Assert.IsNotType(Of Form2)(said)
            Next
            ' Only the original shop.txt is left, so neither rejected attempt wrote a store entry.
            Assert.Equal({Path.Combine(project.Store, "shop.txt")}, Directory.GetFiles(project.Store))
        End Using
    End Sub

    <Fact>
    Public Sub NextStoresTheProjectAndOpensForm2()
        Dim project As New TestProject()
        Using form As New Form1()
            form.Show()
            form.projectName.Text = "new"
            form.projectFolder.Text = project.Folder
            Dim opened As Form2 = Nothing
            TestProject.WhenModal(Of Form2)(Sub(f) opened = f)
            form.step2.PerformClick()
            opened.Dispose()
            ' The new store entry's content is the project folder path.
            Assert.Equal(project.Folder, File.ReadAllText(Path.Combine(project.Store, "new.txt")))
            Assert.Equal("PHPDoc - new", opened.Text)
        End Using
    End Sub
End Class
