Imports Microsoft.Win32

' Form1_Load: the install screen, or the update screen where the product is installed.
Public Class ScreenTests

    <Fact>
    Public Sub Install_screen_shows_the_texts_of_install_ini()
        ' Only string1, string3 and string10 have text, and the others stay empty.
        Prepare("string3=Третья строка", "string10=Last line")
        Using form = ShowForm()
            Assert.Equal("Установка Sample Tools", form.Text)
            Assert.Equal("Установить Sample Tools", Find(Of Button)(form, "Button2").Text)
            Assert.Equal("путь для установки", Find(Of Label)(form, "Label2").Text)
            ' With no INSTALLPATH in the registry, the path comes from target_folder.
            Assert.Equal("/tmp/sample_tools", Find(Of TextBox)(form, "TextBox3").Text)
            ' Non-empty strings are joined by CRLF, and empty ones are skipped.
            Assert.Equal("First line" & vbCrLf & "Третья строка" & vbCrLf & "Last line", Find(Of TextBox)(form, "TextBox2").Text)
            Assert.Equal("https://example.com/", Find(Of LinkLabel)(form, "LinkLabel1").Text)
            Assert.True(Find(Of LinkLabel)(form, "LinkLabel1").Visible)
        End Using
        ' An empty web value hides the link.
        Prepare("web=")
        Using form = ShowForm()
            Assert.False(Find(Of LinkLabel)(form, "LinkLabel1").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub Update_screen_when_INSTALLPATH_names_an_existing_folder()
        Dim installed As String = NewFolder()
        Prepare()
        ' target_folder_reg in the sample settings names this key, and an INSTALLPATH pointing at
        ' an existing folder selects the update screen.
        Registry.LocalMachine.CreateSubKey("SOFTWARE\SampleTools").SetValue("INSTALLPATH", installed)
        Using form = ShowForm()
            Assert.Equal("Обновление Sample Tools", form.Text)
            Assert.Equal("Обновить Sample Tools", Find(Of Button)(form, "Button2").Text)
            Assert.Equal("путь для обновления", Find(Of Label)(form, "Label2").Text)
            ' The update path is the registry's folder, not target_folder.
            Assert.Equal(installed, Find(Of TextBox)(form, "TextBox3").Text)
        End Using
        ' The registry value stays but its folder is gone, so the install screen and target_folder
        ' return.
        Directory.Delete(installed)
        Using form = ShowForm()
            Assert.Equal("Установка Sample Tools", form.Text)
            Assert.Equal("/tmp/sample_tools", Find(Of TextBox)(form, "TextBox3").Text)
        End Using
    End Sub

End Class
