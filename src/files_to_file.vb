Namespace installer_lisp_lib

    Public Class files_to_file

        ' The product's data file is a zip archive. Every entry, with its sub-folders, is
        ' written under target_folder; a file that is already there is overwritten, so an
        ' update installs over the existing folder.
        Public Sub extract_pack_file(ByVal pack_file As String, ByVal target_folder As String)
            Using archive As ZipArchive = ZipFile.OpenRead(pack_file)
                For Each entry As ZipArchiveEntry In archive.Entries
                    Dim target_path As String = Path.Combine(target_folder, entry.FullName)
                    If entry.Name = "" Then
                        Directory.CreateDirectory(target_path)
                    Else
                        Directory.CreateDirectory(Path.GetDirectoryName(target_path))
                        entry.ExtractToFile(target_path, True)
                    End If
                Next
            End Using
        End Sub

    End Class

End Namespace
