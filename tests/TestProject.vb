''' <summary>
''' A test's own project: a PHP folder and a store of projects under a new temporary folder, with
''' PHPDOC_SAVE_LOCATION pointed at the store, as the README's start command points it.
''' </summary>
Friend Class TestProject
    Public ReadOnly Store As String
    Public ReadOnly Folder As String
    Private Const ShopPhp As String = "<?php" & vbLf & "class Shop {" & vbLf & "    var $items;" & vbLf & "    private var $total;" & vbLf &
        "    /**" & vbLf & "     * Adds an item." & vbLf & "     * @param string $name" & vbLf & "     */" & vbLf &
        "    public function add($name, $price) {" & vbLf & "    }" & vbLf & "    private function recount() {" & vbLf & "    }" & vbLf &
        "    abstract protected function check($id);" & vbLf & "}" & vbLf

    Sub New(Optional name As String = "shop")
        Dim root As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Store = Path.Combine(root, "store")
        Folder = Path.Combine(root, "proj")
        Directory.CreateDirectory(Store)
        Directory.CreateDirectory(Path.Combine(Folder, "lib", "sub"))
        File.WriteAllText(Path.Combine(Folder, "index.php"), "<?php" & vbLf & "echo 'hello';" & vbLf)
        File.WriteAllText(Path.Combine(Folder, "notes.txt"), "not PHP")
        File.WriteAllText(Path.Combine(Folder, "lib", "Shop.php"), ShopPhp)
        File.WriteAllText(Path.Combine(Folder, "lib", "sub", "util.php"), "<?php" & vbLf & "$x = 1;" & vbLf)
        File.WriteAllText(Path.Combine(Store, name & ".txt"), Folder)
        Environment.SetEnvironmentVariable("PHPDOC_SAVE_LOCATION", Store)
    End Sub

    Function PathOf(ParamArray parts As String()) As String
        Return Path.Combine(Folder, Path.Combine(parts))
    End Function

    ''' <summary>
    ''' Hands the next window of type T that is shown modally (a MsgBox or a ShowDialog) to look, on
    ''' the UI thread, then closes it.
    ''' </summary>
    Shared Sub WhenModal(Of T As Form)(look As Action(Of T))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim shown = Application.OpenForms.OfType(Of T)().LastOrDefault(Function(f) f.Modal)
                                   If shown Is Nothing Then Return
                                   timer.Dispose()
                                   look(shown)
                                   shown.Close()
                               End Sub
        timer.Start()
    End Sub
End Class
