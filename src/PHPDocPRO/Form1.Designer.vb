Namespace PHPDocPRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.projectFolder = New System.Windows.Forms.TextBox()
        Me.browse = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.step2 = New System.Windows.Forms.Button()
        Me.projectName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.projectList = New System.Windows.Forms.ComboBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'projectFolder
        '
        Me.projectFolder.Location = New System.Drawing.Point(111, 91)
        Me.projectFolder.Name = "projectFolder"
        Me.projectFolder.Size = New System.Drawing.Size(197, 20)
        Me.projectFolder.TabIndex = 0
        '
        'browse
        '
        Me.browse.Location = New System.Drawing.Point(314, 88)
        Me.browse.Name = "browse"
        Me.browse.Size = New System.Drawing.Size(75, 23)
        Me.browse.TabIndex = 1
        Me.browse.Text = "Browse"
        Me.browse.UseVisualStyleBackColor = True
        '
        'step2
        '
        Me.step2.Location = New System.Drawing.Point(274, 227)
        Me.step2.Name = "step2"
        Me.step2.Size = New System.Drawing.Size(75, 23)
        Me.step2.TabIndex = 2
        Me.step2.Text = "Next"
        Me.step2.UseVisualStyleBackColor = True
        '
        'projectName
        '
        Me.projectName.Location = New System.Drawing.Point(111, 54)
        Me.projectName.Name = "projectName"
        Me.projectName.Size = New System.Drawing.Size(136, 20)
        Me.projectName.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 61)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Project name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 97)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Project location"
        '
        'projectList
        '
        Me.projectList.FormattingEnabled = True
        Me.projectList.Location = New System.Drawing.Point(253, 54)
        Me.projectList.Name = "projectList"
        Me.projectList.Size = New System.Drawing.Size(133, 21)
        Me.projectList.Sorted = True
        Me.projectList.TabIndex = 6
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(360, 227)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(111, 122)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Label3"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(446, 262)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.projectList)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.projectName)
        Me.Controls.Add(Me.step2)
        Me.Controls.Add(Me.browse)
        Me.Controls.Add(Me.projectFolder)
        Me.Name = "Form1"
        Me.Text = "PHPDoc"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents projectFolder As System.Windows.Forms.TextBox
    Friend WithEvents browse As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents step2 As System.Windows.Forms.Button
    Friend WithEvents projectName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents projectList As System.Windows.Forms.ComboBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
End Namespace
