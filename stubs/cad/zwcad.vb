' Stand-in for the CAD (AutoCAD/ZWCAD) that the installer starts, a host program that is not
' rebuilt here: a plain console program built as zwcad.exe that prints the arguments it was
' started with, each in brackets ("[/b] [<install folder>\install.scr]"), and ends.
Module zwcad

    Sub Main(ByVal args As String())
        Console.WriteLine("zwcad stand-in started with: [" & String.Join("] [", args) & "]")
    End Sub

End Module
