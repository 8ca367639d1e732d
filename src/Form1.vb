' Installs or updates an add-on for a CAD program, driven by keys in the "install" section read
' through INI.Read. On load it uses a registry path to choose between install and update mode and
' the default target folder, and it fills ListBox1 with candidate acad.exe or zwcad.exe paths
' found in three registry locations. The user picks the CAD executable into TextBox1, from the
' list or with Button1, and picks the target folder into TextBox3 with Button3. Button2 checks
' both paths, unpacks the data file into the target folder, writes install.scr, and starts the CAD
' with that script. After that it locks the inputs, and the next click on Button2 ends the
' program.
Imports System.IO

Public Class Form1
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OpenFileDialog1.Filter = "acad(zwcad)|acad.exe;zwcad.exe"
        OpenFileDialog1.FileName = ""
        Dim dialog_ret As DialogResult
        dialog_ret = OpenFileDialog1.ShowDialog

        ' vbOK and vbYes have the same values as DialogResult.OK and DialogResult.Yes; on Cancel,
        ' TextBox1 keeps its old text.
        If dialog_ret = vbOK Or dialog_ret = vbYes Then
            TextBox1.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' There are ten slots, one for each of the keys string1 to string10.
        Dim product_list(9) As String : Dim product_list_string As String = ""


        product_list(0) = INI.Read("install", "string1")
        product_list(1) = INI.Read("install", "string2")
        product_list(2) = INI.Read("install", "string3")
        product_list(3) = INI.Read("install", "string4")
        product_list(4) = INI.Read("install", "string5")
        product_list(5) = INI.Read("install", "string6")
        product_list(6) = INI.Read("install", "string7")
        product_list(7) = INI.Read("install", "string8")
        product_list(8) = INI.Read("install", "string9")
        product_list(9) = INI.Read("install", "string10")

        ' The first entry is kept even if it is empty; later ones are added on a new line only
        ' when they are not empty, so string1 "A", string2 "", string3 "B" gives "A", a line
        ' break, then "B".
        product_list_string = product_list(0)
        For i = 1 To 9
            If product_list(i) <> "" Then product_list_string = product_list_string & vbCrLf & product_list(i)
        Next

        Dim registered_install_path As String = ""

        Try
            ' The key path comes from target_folder_reg; any exception, such as a malformed path,
            ' is swallowed and leaves the path empty, which means install mode.
            Dim regvalue As Object = My.Computer.Registry.GetValue(INI.Read("install", "target_folder_reg"), "INSTALLPATH", "")
            If Not regvalue = Nothing Then
                registered_install_path = regvalue.ToString()
                ' A recorded folder that no longer exists on disk is treated as if no install had
                ' been found.
                If Directory.Exists(registered_install_path) = False Then registered_install_path = ""
            End If

        Catch ex As Exception
        End Try

        ' An empty path selects the install wording and the default target_folder; otherwise the
        ' update wording is used and the registered folder is offered.
        If registered_install_path = "" Then
            Label2.Text = "путь для установки"
            Me.Text = "Установка " & INI.Read("install", "product_name")
            Button2.Text = "Установить " & INI.Read("install", "product_name")
            TextBox3.Text = INI.Read("install", "target_folder")
        Else
            Label2.Text = "путь для обновления"
            Me.Text = "Обновление " & INI.Read("install", "product_name")
            Button2.Text = "Обновить " & INI.Read("install", "product_name")
            TextBox3.Text = registered_install_path
        End If

        TextBox2.Text = product_list_string

        Dim web As String = INI.Read("install", "web")
        If web <> "" Then
            LinkLabel1.Text = web
        Else
            LinkLabel1.Visible = False
        End If

        Try
            Dim myRoot As Microsoft.Win32.RegistryKey
            Dim myKey As Microsoft.Win32.RegistryKey
            Dim myValNames As String()
            Dim myValName As String

            ' Value names containing zwcad.exe are taken as executable paths; a missing key makes
            ' GetValueNames throw, and the Catch skips this source.
            myRoot = My.Computer.Registry.ClassesRoot
            myKey = myRoot.OpenSubKey("Local Settings\Software\Microsoft\Windows\Shell\MuiCache")
            myValNames = myKey.GetValueNames
            For Each myValName In myValNames
                If InStr(myValName.ToLower, "zwcad.exe") > 0 Then
                    If Not ListBox1.Items.Contains(myValName) Then
                        ListBox1.Items.Add(myValName.ToLower)
                    End If
                End If
            Next

        Catch ex As Exception
            '''not found local settings
        End Try

        Try
            Dim myRoot As Microsoft.Win32.RegistryKey
            Dim myKey As Microsoft.Win32.RegistryKey
            Dim myIconPath As String
            myRoot = My.Computer.Registry.ClassesRoot
            myKey = myRoot.OpenSubKey("LispFile\DefaultIcon")

            ' Reads the default value of the LISP file type's icon, lowercased so that the
            ' zwcad.exe checks below ignore case.
            myIconPath = myKey.GetValue(vbNullString).ToString.ToLower

            If InStr(myIconPath, "zwcad.exe") > 0 Then
                '''удаляем мусорные символы, которые иногда в значении ключа присутствуют
                If InStr(myIconPath, "zwcad.exe,") > 0 Then
                    ' InStr is 1-based, so for "c:\zwcad.exe,0" it returns 4, and Substring(0, 12)
                    ' keeps "c:\zwcad.exe", cutting everything after ".exe".
                    myIconPath = myIconPath.Substring(0, InStr(myIconPath, "zwcad.exe,") + 8)
                End If

                ' The path is listed only if the trimmed file really exists.
                If FileIO.FileSystem.FileExists(myIconPath) Then
                    If Not ListBox1.Items.Contains(myIconPath) Then
                        ListBox1.Items.Add(myIconPath)
                    End If
                End If
            End If

        Catch ex As Exception
            '''not found local settings
        End Try

        Dim root As Microsoft.Win32.RegistryKey
        Dim key As Microsoft.Win32.RegistryKey
        Dim SubKeyNames As String()
        Dim SubKeyName As String

        root = My.Computer.Registry.LocalMachine
        ' Lists the machine-wide Windows Installer products registered under the LocalSystem SID.
        key = root.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products")
        SubKeyNames = key.GetSubKeyNames


        For Each SubKeyName In SubKeyNames

            Dim myKey As Microsoft.Win32.RegistryKey
            ' If a product has no InstallProperties, myKey is Nothing and GetValueNames throws
            ' inside the Try, so that product is skipped.
            myKey = root.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products\" & SubKeyName & "\InstallProperties")

            Try
                Dim myValNames As String()
                Dim myValName As String
                Dim displayname As String = ""
                Dim installlocation As String = ""

                myValNames = myKey.GetValueNames
                For Each myValName In myValNames
                    ' Value names are matched without regard to case, and the install location is
                    ' lowercased to match the list entries.
                    If myValName.ToLower = "displayname" Then displayname = myKey.GetValue(myValName)
                    If myValName.ToLower = "installlocation" Then installlocation = myKey.GetValue(myValName).ToString.ToLower
                Next

                ' The exe name is joined straight onto the location, so "c:\cad\" gives
                ' "c:\cad\acad.exe"; both values must be present.
                If displayname <> "" And installlocation <> "" Then

                    ' The display name is matched without regard to case, and one product can
                    ' match both the AutoCAD and the ZWCAD branch.
                    If InStr(displayname.ToLower, "autocad") > 0 Then
                        If FileIO.FileSystem.FileExists(installlocation & "acad.exe") Or FileIO.FileSystem.FileExists(installlocation & "zwcad.exe") Then
                            If Not ListBox1.Items.Contains(installlocation & "acad.exe") Then
                                ListBox1.Items.Add(installlocation & "acad.exe")
                            End If
                        End If
                    End If

                    If InStr(displayname.ToLower, "zwcad") > 0 Then
                        If FileIO.FileSystem.FileExists(installlocation & "zwcad.exe") Or FileIO.FileSystem.FileExists(installlocation & "zwcad.exe") Then
                            If Not ListBox1.Items.Contains(installlocation & "zwcad.exe") Then
                                ListBox1.Items.Add(installlocation & "zwcad.exe")
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
            End Try
            ' Each product key is closed inside the loop, even when reading it failed.
            If myKey IsNot Nothing Then myKey.Close()
        Next

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' Copies the chosen list entry into the CAD path box used by Button2.
        TextBox1.Text = ListBox1.SelectedItem
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim str_path As String = Application.StartupPath

        ' Once a run has succeeded the button reads "Закрыть", and this click ends the program.
        If Button2.Text = "Закрыть" Then End

        If TextBox1.Text = "" Then
            MsgBox("Не задан путь к CAD")
            Exit Sub
        Else
            ' The CAD path is checked before anything is unpacked, so a bad path leaves the target
            ' folder untouched.
            If Not FileIO.FileSystem.FileExists(TextBox1.Text) Then
                MsgBox("Ошибка! Не найден исполняемый файл " & TextBox1.Text & " по указанному пути.")
                Exit Sub
            End If
        End If

        Dim from_folder As String = str_path
        ' A trailing backslash is removed so that the later "\" joins give single separators:
        ' "C:\x\" becomes "C:\x".
        If TextBox3.Text <> "" AndAlso TextBox3.Text.Substring(TextBox3.Text.Length - 1) = "\" Then TextBox3.Text = TextBox3.Text.Substring(0, TextBox3.Text.Length - 1)

        ' The data pack must sit next to the installer executable; if it is missing, the run stops
        ' before any folder is created.
        If FileIO.FileSystem.FileExists(from_folder & "\" & INI.Read("install", "data")) Then
            If TextBox3.Text = "" Then
                MsgBox("Не задан путь для установки.")
                Exit Sub
            End If

            Try
                ' CreateDirectory also creates missing parent folders and does not fail when the
                ' folder already exists.
                FileIO.FileSystem.CreateDirectory(TextBox3.Text)
            Catch ex As Exception
                MsgBox("Ошибка! Не удалось создать папку " & TextBox3.Text)
                Exit Sub
            End Try

            If FileIO.FileSystem.DirectoryExists(TextBox3.Text) Then
                Dim file As New installer_lisp_lib.files_to_file
                ' The pack is unpacked into the target folder before the script that refers to its
                ' files is written.
                file.extract_pack_file(from_folder & "\" & INI.Read("install", "data"), TextBox3.Text)
            End If
        Else
            MsgBox("Ошибка! Не найден файл " & INI.Read("install", "data"))
            Exit Sub
        End If

        '''все файлы на месте
        If str_path.Substring(str_path.Length) <> "\" Then str_path = str_path & "\"

        ' The legacy file number 1 is used, and Output mode overwrites any existing install.scr.
        FileOpen(1, TextBox3.Text & "\install.scr", OpenMode.Output)

        Dim s As String

        ' AutoLISP strings treat a backslash as an escape, so backslashes are doubled: folder
        ' C:\bx with main.lsp gives (load "C:\\bx\\main.lsp").
        s = "(load " & Chr(34) & TextBox3.Text & "\" & INI.Read("install", "load_lsp") & Chr(34) & ")"
        s = s.Replace("\", "\\")
        PrintLine(1, s)


        ' Calls the function named by run_lsp with the target folder as its string argument, for
        ' example (setup "C:\\bx").
        s = "(" & INI.Read("install", "run_lsp") & " " & Chr(34) & TextBox3.Text & Chr(34) & ")"
        s = s.Replace("\", "\\")
        PrintLine(1, s)

        ' The file is closed before the CAD starts, so the script is complete when the CAD reads
        ' it.
        FileClose(1)
        ' The /b switch makes the CAD run install.scr at startup; the quotes keep a folder with
        ' spaces in one argument.
        Process.Start(TextBox1.Text, "/b " & Chr(34) & TextBox3.Text & "\install.scr" & Chr(34))

        ' Inputs are locked after launch so the paths shown match what was installed, and Button2
        ' becomes the exit button.
        Button1.Enabled = False
        Button3.Enabled = False
        TextBox1.Enabled = False
        TextBox3.Enabled = False
        ListBox1.Enabled = False
        Button2.Text = "Закрыть"

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim myfolder As New FolderBrowserDialog
        If myfolder.ShowDialog = Windows.Forms.DialogResult.OK Then
            TextBox3.Text = myfolder.SelectedPath
            ' A fixed subfolder is appended. For a drive root, "D:\" + "\bridanex" gives
            ' "D:\\bridanex", and the Replace collapses that to "D:\bridanex". It skips the first
            ' character, so that a network path keeps its leading "\\".
            TextBox3.Text = TextBox3.Text & "\bridanex"
            TextBox3.Text = TextBox3.Text.Substring(0, 1) & TextBox3.Text.Substring(1).Replace("\\", "\")
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The label text is handed to the shell, which opens it with its default handler, such as
        ' a browser for a web address.
        Process.Start(LinkLabel1.Text)
    End Sub

End Class
