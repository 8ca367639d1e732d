' Button2: the install run and the inputs it checks first.
Public Class InstallTests

    <Fact>
    Public Sub Install_unpacks_the_data_file_writes_install_scr_and_starts_the_CAD()
        ' The space in the folder name checks that paths stay whole, both inside the Lisp strings
        ' of install.scr and as a single CAD argument.
        Dim target As String = Path.Combine(NewFolder(), "sample tools")
        Dim cad As String = MakeRecordingProgram("zwcad.exe")
        Prepare("target_folder=" & target)
        MakeDataFile("sample.lsp", "lisp/sample_more.lsp", "docs/")
        ' This older copy is already in place, and the data file's version must overwrite it.
        Directory.CreateDirectory(Path.Combine(target, "lisp"))
        File.WriteAllText(Path.Combine(target, "lisp", "sample_more.lsp"), "an older version")
        Using form = ShowForm()
            Find(Of TextBox)(form, "TextBox1").Text = cad
            Find(Of Button)(form, "Button2").PerformClick()
            Assert.Equal("sample.lsp", File.ReadAllText(Path.Combine(target, "sample.lsp")))
            Assert.Equal("lisp/sample_more.lsp", File.ReadAllText(Path.Combine(target, "lisp", "sample_more.lsp")))
            Assert.True(Directory.Exists(Path.Combine(target, "docs")))
            ' The load line doubles the backslash, as a Lisp string needs, and run_lsp is called
            ' with the target folder.
            Assert.Equal({"(load """ & target & "\\sample.lsp"")", "(sample_setup """ & target & """)"},
                         File.ReadAllLines(Path.Combine(target, "install.scr")))
            ' The recording program writes each argument in brackets: "/b", then the path of
            ' install.scr.
            Assert.Equal("[/b][" & target & "\install.scr]", ArgumentsOf(cad))
            ' After an install every input is disabled, and Button2 becomes "Закрыть" (Close).
            For Each name In {"Button1", "Button3", "TextBox1", "TextBox3", "ListBox1"}
                Assert.False(form.Controls.Find(name, True)(0).Enabled, name)
            Next
            Assert.Equal("Закрыть", Find(Of Button)(form, "Button2").Text)
        End Using
    End Sub

    <Fact>
    Public Sub Install_stops_with_a_message_at_each_missing_input()
        Dim target As String = Path.Combine(NewFolder(), "target")
        Dim cad As String = MakeRecordingProgram("zwcad.exe")
        Prepare("target_folder=" & target)
        MakeDataFile("sample.lsp")
        Using form = ShowForm()
            Dim install As Action = AddressOf Find(Of Button)(form, "Button2").PerformClick
            Dim cad_path = Find(Of TextBox)(form, "TextBox1"), install_path = Find(Of TextBox)(form, "TextBox3")
            ' The checks come in this order: empty CAD path, missing CAD file, empty install path,
            ' a folder that can't be created, and a missing data file. Each message box is read
            ' and closed before the next input is fixed.
            Assert.Equal("Не задан путь к CAD", MessageOf(install))
            cad_path.Text = cad & "_missing"
            Assert.Equal("Ошибка! Не найден исполняемый файл " & cad & "_missing по указанному пути.", MessageOf(install))
            cad_path.Text = cad
            install_path.Text = ""
            Assert.Equal("Не задан путь для установки.", MessageOf(install))
            ' This folder can't be created because it would sit under the recording program, which
            ' is a file.
            install_path.Text = cad & "/target"
            Assert.Equal("Ошибка! Не удалось создать папку " & cad & "/target", MessageOf(install))
            install_path.Text = target
            File.Delete(DataFile)
            Assert.Equal("Ошибка! Не найден файл data.zip", MessageOf(install))
            ' The failed data-file check leaves no target folder behind, and Button2 keeps its
            ' install text.
            Assert.False(Directory.Exists(target))
            Assert.Equal("Установить Sample Tools", Find(Of Button)(form, "Button2").Text)
        End Using
    End Sub

End Class
