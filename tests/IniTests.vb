' INI: the Windows profile calls on install.ini beside the program.
Public Class IniTests

    ' Mono hands the Nothing of DeleteValue and DeleteSection on to the call, then throws
    ' NullReferenceException as it copies that Nothing back, after the call has done its work.
    Private Sub DeleteUnderMono(delete As Action)
        Try
            delete()
        Catch ex As NullReferenceException
        End Try
    End Sub

    <Fact>
    Public Sub Write_Read_and_Delete_keep_install_ini()
        Prepare()
        INI.Write("install", "product_name", "Other Tools")
        INI.Write("other", "key", "value")
        Assert.Equal("Other Tools", INI.Read("install", "product_name"))
        DeleteUnderMono(Sub() INI.DeleteValue("install", "product_name"))
        Assert.Equal("ошибка INI", INI.Read("install", "product_name"))
        Assert.Equal("data.zip", INI.Read("install", "data"))
        DeleteUnderMono(Sub() INI.DeleteSection("install"))
        Assert.Equal("ошибка INI", INI.Read("install", "data"))
        Assert.Equal("ошибка INI", INI.Read("install", "web"))
        Assert.Equal("value", INI.Read("other", "key"))
    End Sub

    <Fact>
    Public Sub Read_cuts_a_long_value_to_254_characters()
        Prepare()
        INI.Write("install", "web", New String("w"c, 300))
        Assert.Equal(New String("w"c, 254), INI.Read("install", "web"))
    End Sub

End Class
