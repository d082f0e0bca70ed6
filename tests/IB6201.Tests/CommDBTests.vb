Imports System.Text

Public Class CommDBTests

    <Fact>
    Public Sub CSV_line_replaces_the_file_or_is_appended()
        Dim objComm As New clsCommDB.mclsCommDB With {.mstrCSV_Write_File_Name = Path.GetTempFileName()}

        ' False replaces the file and True adds a line after it, so the later False call leaves
        ' only "3".
        Assert.True(objComm.pfcCSV_Write_Item("IB6201", False, "1,エラー"))
        Assert.True(objComm.pfcCSV_Write_Item("IB6201", True, "2,エラー"))
        ' The file is read back in the system's default encoding, the one the check expects it to
        ' use.
        Assert.Equal({"1,エラー", "2,エラー"}, File.ReadAllLines(objComm.mstrCSV_Write_File_Name, Encoding.Default))
        Assert.True(objComm.pfcCSV_Write_Item("IB6201", False, "3"))
        Assert.Equal({"3"}, File.ReadAllLines(objComm.mstrCSV_Write_File_Name, Encoding.Default))
    End Sub

    <Fact>
    Public Sub Message_is_looked_up_by_number()
        Dim objComm As New clsCommDB.mclsCommDB With {.mstrPATH = AppDir}
        ' The common start must run before the database is opened, and both must run before any
        ' message lookup.
        Assert.True(objComm.pfc共通開始())
        Assert.True(objComm.pfcDBOpen())

        Assert.True(objComm.FncGET_MSG(27, 27))
        Assert.Equal("エラーＣＳＶを書き出しました。", objComm.mstrMsg_1)
        ' A number with no message gives False rather than an exception.
        Assert.False(objComm.FncGET_MSG(99, 99))
        objComm.mcnnMate.Close()
    End Sub

End Class
