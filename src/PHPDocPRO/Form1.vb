' Keeps a list of projects, each saved as a text file named after the project in the save folder,
' holding the project's folder path. On load, the drop-down is filled from those files. Picking a
' project restores its name and folder and shows the size of that folder's "PHPDoc\orig" cache.
' Step two rewrites the project's file and opens Form2 as a modal dialog with the project name.
Imports System.IO
Namespace PHPDocPRO
Public Class Form1
	''' <summary>
	''' Uses the PHPDOC_SAVE_LOCATION environment variable when it is set, otherwise this fixed
	''' default.
	''' </summary>
	Public projectSaveLocation As String = If(Environment.GetEnvironmentVariable("PHPDOC_SAVE_LOCATION"), "C:\phpdoc")

	Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		' Centres on the whole virtual screen, so with several monitors the form can sit across
		' them.
		Me.Location = New Point(SystemInformation.VirtualScreen.Width / 2 - Me.Width / 2, SystemInformation.VirtualScreen.Height / 2 - Me.Height / 2)
		projectList.DropDownStyle = ComboBoxStyle.DropDownList
		Directory.CreateDirectory(projectSaveLocation)
		Dim files() As String = Directory.GetFiles(projectSaveLocation)
		For Each s As String In files
			' Every file in the folder is listed, and Replace strips every ".txt", so "a.txt.txt"
			' shows as "a".
			s = Path.GetFileName(s).Replace(".txt", "")
			projectList.Items.Add(s)
		Next
        Label3.Text = ""
    End Sub
	
	Private Sub browse_Click(sender As Object, e As EventArgs) Handles browse.Click
		FolderBrowserDialog1.ShowDialog()
		projectFolder.Text = FolderBrowserDialog1.SelectedPath
	End Sub

	Private Sub step2_Click(sender As Object, e As EventArgs) Handles step2.Click
		Directory.CreateDirectory(projectSaveLocation)
		If projectName.Text.Length = 0 Then
			MsgBox("Add project name")
			Return
		End If
		If projectFolder.Text.Length = 0 Then
			MsgBox("Add project url")
			Return
		End If
		If File.Exists(projectSaveLocation & "\" & projectName.Text & ".txt") Then
			File.Delete(projectSaveLocation & "\" & projectName.Text & ".txt")
		End If
		File.WriteAllText(projectSaveLocation & "\" & projectName.Text & ".txt", projectFolder.Text)
		' Set before ShowDialog so the value is in place when the modal form opens.
		Form2.projectName = projectName.Text
		Form2.ShowDialog()
	End Sub


	Private Sub projectList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles projectList.SelectedIndexChanged
		projectName.Text = projectList.SelectedItem
		projectFolder.Text = File.ReadAllText(projectSaveLocation & "\" & projectName.Text & ".txt")
		Dim path As String = File.ReadAllText(projectSaveLocation & "\" & projectName.Text & ".txt")
		FolderBrowserDialog1.SelectedPath = path
		
		If Directory.Exists(path & "\PHPDoc\orig") Then
			' Bytes are divided by 1024 twice, then Math.Round rounds halves to even, so 2,621,440
			' bytes (2.5) shows as "2 MB".
			Label3.Text = "Cache folder size ""PHPDoc\orig"": " & Math.Round(DirSize(New DirectoryInfo(path & "\PHPDoc\orig")) / 1024 / 1024).ToString & " MB"
		Else
			Label3.Text = ""
        End If
	End Sub

	Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Adds up file lengths in d, then recurses into each subdirectory, so the total covers the
	''' whole tree.
	''' </summary>
	Private Function DirSize(ByVal d As DirectoryInfo) As Long

		Dim Size As Long = 0
		' Add file sizes.
		Dim fis As FileInfo() = d.GetFiles()
		For Each fi As FileInfo In fis
			Size += fi.Length
		Next
		' Add subdirectory sizes.
		Dim dis As DirectoryInfo() = d.GetDirectories()
		For Each di As DirectoryInfo In dis
			Size += DirSize(di)
		Next
		Return Size

	End Function

End Class
End Namespace
