Imports System.Reflection
Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' What the tests share. The program's folder is the test output folder (Application.StartupPath),
' where each test writes the install.ini and data file it needs. Mono's registry lives in a fresh
' temporary folder, named in MONO_REGISTRY_PATH before the first registry call.
Module Fixture
    Public Const ProductsKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products"
    Public Const MuiCacheKey As String = "Local Settings\Software\Microsoft\Windows\Shell\MuiCache"
    Public ReadOnly RegistryFolder As String = NewRegistry()
    Public ReadOnly DataFile As String = Path.Combine(Application.StartupPath, "data.zip")

    Private ReadOnly sample_settings As String() = {
        "product_name=Sample Tools", "string1=First line", "string2=", "string3=", "string4=",
        "string5=", "string6=", "string7=", "string8=", "string9=", "string10=",
        "target_folder=/tmp/sample_tools", "target_folder_reg=HKEY_LOCAL_MACHINE\SOFTWARE\SampleTools",
        "web=https://example.com/", "data=data.zip", "load_lsp=sample.lsp", "run_lsp=sample_setup"}

    Private Function NewRegistry() As String
        Dim folder As String = NewFolder()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", folder)
        Return folder
    End Function

    Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ' A fresh start: install.ini from the sample settings, each "key=value" given in place of its
    ' key, no data file, and a registry that holds only the Products key that every Windows has.
    Sub Prepare(ParamArray settings As String())
        Dim lines As New List(Of String) From {"[install]"}
        For Each line As String In sample_settings
            Dim key As String = line.Split("="c)(0) & "="
            lines.Add(If(Array.Find(settings, Function(given) given.StartsWith(key)), line))
        Next
        File.WriteAllLines(Path.Combine(Application.StartupPath, "install.ini"), lines)
        File.Delete(DataFile)
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Microsoft", False)
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\SampleTools", False)
        Registry.ClassesRoot.DeleteSubKeyTree("Local Settings", False)
        Registry.ClassesRoot.DeleteSubKeyTree("LispFile", False)
        Registry.LocalMachine.CreateSubKey(ProductsKey).Close()
    End Sub

    ' The data file beside the program: a zip of the given entries, "name" or "folder/name"
    ' holding its own name, or "folder/" for an empty folder.
    Sub MakeDataFile(ParamArray entries As String())
        Using archive As ZipArchive = ZipFile.Open(DataFile, ZipArchiveMode.Create)
            For Each name As String In entries
                Using writer As New StreamWriter(archive.CreateEntry(name).Open())
                    If Not name.EndsWith("/") Then writer.Write(name)
                End Using
            Next
        End Using
    End Sub

    ' A program in a folder of its own that writes the arguments it was started with, each in
    ' brackets, into args.txt beside it.
    Function MakeRecordingProgram(name As String) As String
        Dim program As String = Path.Combine(NewFolder(), name)
        File.WriteAllText(program, "#!/bin/sh" & vbLf & "{ for a; do printf '[%s]' ""$a""; done; echo; } > ""$(dirname ""$0"")/args.txt""" & vbLf)
        Process.Start("chmod", "+x " & program).WaitForExit()
        Return program
    End Function

    ' The arguments that the recording program was started with, waited for up to 10 seconds.
    Function ArgumentsOf(program As String) As String
        Dim args As String = Path.Combine(Path.GetDirectoryName(program), "args.txt")
        For i = 1 To 100
            If File.Exists(args) AndAlso File.ReadAllText(args).EndsWith(vbLf) Then Return File.ReadAllText(args).TrimEnd()
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    Function ShowForm() As WindowsApplication1.Form1
        Dim form As New WindowsApplication1.Form1
        form.Show()
        Return form
    End Function

    Function Find(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ' Runs action, answering the first other window that it opens (a message box, or one of
    ' Mono's file and folder dialogs, which are forms too) with answer.
    Sub Answer(action As Action, answer As Action(Of Form))
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms
                                       If Not TypeOf open Is WindowsApplication1.Form1 Then
                                           timer.Stop()
                                           answer(open)
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        action()
        timer.Dispose()
    End Sub

    ' The text of the message box that action shows, closed once read.
    Function MessageOf(action As Action) As String
        Dim text As String = Nothing
        Answer(action, Sub(box)
                           text = CStr(PrivateField(box, "msgbox_text"))
                           box.Close()
                       End Sub)
        Return text
    End Function

    Function PrivateField(owner As Object, name As String) As Object
        Return owner.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner)
    End Function

    Sub ClickButton(form As Form, text As String)
        For Each control As Control In form.Controls
            If TypeOf control Is Button AndAlso control.Text = text Then CType(control, Button).PerformClick()
        Next
    End Sub
End Module
