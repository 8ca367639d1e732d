Imports Microsoft.Win32

' Finding the CAD: the list from the registry, and the two browse buttons.
Public Class CadTests

    ''' <summary>
    ''' Creates ProductsKey\name\InstallProperties, making any missing parent keys, with the
    ''' DisplayName and InstallLocation values of an installed-product entry.
    ''' </summary>
    Private Sub AddProduct(name As String, display_name As String, install_location As String)
        Using properties = Registry.LocalMachine.CreateSubKey(ProductsKey & "\" & name & "\InstallProperties")
            properties.SetValue("DisplayName", display_name)
            properties.SetValue("InstallLocation", install_location)
        End Using
    End Sub

    <Fact>
    Public Sub CAD_list_holds_each_CAD_found_in_the_registry_once()
        ' Only zwcad.exe is written here, yet acad.exe from this folder is still expected in the
        ' list.
        Dim cad As String = NewFolder()
        File.WriteAllText(Path.Combine(cad, "zwcad.exe"), "")
        Prepare()
        Using mui_cache = Registry.ClassesRoot.CreateSubKey(MuiCacheKey)
            mui_cache.SetValue("C:\CAD\ZWCAD.exe", "ZWCAD")
            mui_cache.SetValue("C:\Tools\notepad.exe", "Notepad")
        End Using
        ' The file-type icon value has the form "path,index", and the expected list holds this
        ' path without its ",0".
        Registry.ClassesRoot.CreateSubKey("LispFile\DefaultIcon").SetValue("", cad & "\zwcad.exe,0")
        AddProduct("1", "AutoCAD 2020", cad & "\")
        AddProduct("2", "ZWCAD 2021", cad & "\")
        AddProduct("3", "ZWCAD 2019", NewFolder() & "\")
        ' Product 4 has no InstallProperties subkey and adds nothing to the expected list.
        Registry.LocalMachine.CreateSubKey(ProductsKey & "\4").Close()
        Using form = ShowForm()
            ' The MuiCache path comes first, lowercased. cad\zwcad.exe appears once, though both
            ' the icon value and ZWCAD 2021 name it. acad.exe comes from AutoCAD 2020. Notepad,
            ' ZWCAD 2019 and product 4 are absent.
            Assert.Equal({"c:\cad\zwcad.exe", cad & "\zwcad.exe", cad & "\acad.exe"},
                         Find(Of ListBox)(form, "ListBox1").Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub Choosing_a_listed_CAD_puts_its_path_into_TextBox1()
        Prepare()
        Registry.ClassesRoot.CreateSubKey(MuiCacheKey).SetValue("C:\CAD\zwcad.exe", "ZWCAD")
        Using form = ShowForm()
            ' The MuiCache entry is the only one, so index 0 is its lowercased path.
            Find(Of ListBox)(form, "ListBox1").SelectedIndex = 0
            Assert.Equal("c:\cad\zwcad.exe", Find(Of TextBox)(form, "TextBox1").Text)
        End Using
    End Sub

    <Fact>
    Public Sub Browse_for_the_CAD_takes_the_chosen_file()
        Dim cad As String = Path.Combine(NewFolder(), "zwcad.exe")
        File.WriteAllText(cad, "")
        Prepare()
        Using form = ShowForm()
            Dim filter As String = Nothing
            ' Answer clicks Button1 while a timer answers the file dialog, and the Filter is read
            ' from the dialog's private owner field while it is still open.
            Answer(AddressOf Find(Of Button)(form, "Button1").PerformClick,
                   Sub(dialog)
                       filter = CType(PrivateField(dialog, "owner"), OpenFileDialog).Filter
                       For Each box In dialog.Controls.OfType(Of ComboBox)()
                           ' Only the editable (DropDown) combo box takes typed text, so the file
                           ' name goes there before Open is clicked.
                           If box.DropDownStyle = ComboBoxStyle.DropDown Then box.Text = cad
                       Next
                       ClickButton(dialog, "Open")
                   End Sub)
            Assert.Equal("acad(zwcad)|acad.exe;zwcad.exe", filter)
            Assert.Equal(cad, Find(Of TextBox)(form, "TextBox1").Text)
        End Using
    End Sub

    <Fact>
    Public Sub Browse_for_the_folder_adds_the_fixed_subfolder()
        Dim folder As String = NewFolder()
        Prepare()
        Using form = ShowForm()
            Answer(AddressOf Find(Of Button)(form, "Button3").PerformClick,
                   Sub(dialog)
                       CType(PrivateField(dialog, "owner"), FolderBrowserDialog).SelectedPath = folder
                       ClickButton(dialog, "OK")
                   End Sub)
            ' The test expects the fixed "\bridanex" to be appended to whatever folder is chosen.
            Assert.Equal(folder & "\bridanex", Find(Of TextBox)(form, "TextBox3").Text)
        End Using
    End Sub

End Class
