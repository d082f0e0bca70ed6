''' <summary>
''' Drives the settings dialog and start-up cleanup through the real form. Edit builds an answer
''' that Answer runs when the settings form is topmost, and each test checks the layout file, the
''' read folder after a restart, or the OK folder. UseFolders runs first so the layout points at a
''' fresh temporary folder.
''' </summary>
Public Class SettingsTests

    Private Shared Function Edit(ByVal strFolder As String, ByVal strButton As String) As Func(Of Form, Boolean)
        Return Function(f)
                   If TypeOf f IsNot FrmIB6201_設定 Then Return False
                   For Each row As DataGridViewRow In CType(f.Controls.Find("dgvXml", True)(0), DataGridView).Rows
                       If CStr(row.Cells(0).Value) = "Xml読込ファイル" Then
                           ' Keeps everything from the first comma on and replaces only the part
                           ' before it, so "x,GoodsData.csv" becomes strFolder & ",GoodsData.csv";
                           ' with no comma, IndexOf returns -1 and Substring throws.
                           row.Cells(1).Value = strFolder & CStr(row.Cells(1).Value).Substring(CStr(row.Cells(1).Value).IndexOf(","c))
                       End If
                   Next
                   CType(f.Controls.Find(strButton, True)(0), Button).PerformClick()
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub Shift_F5_changes_the_read_folder_for_the_next_start_and_Cancel_changes_nothing()
        Dim strDir = UseFolders()
        Dim frm = StartForm()
        Dim bytLayout = File.ReadAllBytes(LayoutFile)

        Answer(Edit("/tmp/取消", "btnCancel"))
        Press(frm, Keys.ShiftKey)
        Press(frm, Keys.F5)
        Assert.Equal(bytLayout, File.ReadAllBytes(LayoutFile))

        Answer(Edit(strDir & "/新", "btnOK"))
        Press(frm, Keys.ShiftKey)
        Press(frm, Keys.F5)
        frm.Close()

        ' The new folder is only seen after a restart, when the layout is read again.
        frm = StartForm()
        Assert.Equal(strDir & "/新\GoodsData.csv", frm.txtRead_File.Text)
        frm.Close()
    End Sub

    <Fact>
    Public Sub Start_deletes_the_OK_files_older_than_the_OK_line_days()
        Dim strOK = Path.Combine(UseFolders(), "CSV_OK")
        Dim strNames = {"OK_File_" & Format(Today.AddDays(-31), "yyyyMMdd") & ".csv",
                        "OK_File_" & Format(Today.AddDays(-30), "yyyyMMdd") & ".csv",
                        "OK_File_" & Format(Today, "yyyyMMdd") & ".csv", "OK_File_x.csv", "other.csv"}
        For Each strName In strNames
            File.WriteAllText(Path.Combine(strOK, strName), "")
        Next

        StartForm().Close()

        ' Only the file dated 31 days back is gone: the 30-day and today's files stay, as do names
        ' without a date or the prefix; both sides are sorted because GetFiles has no set order.
        Assert.Equal(strNames.Skip(1).OrderBy(Function(s) s),
                     Directory.GetFiles(strOK).Select(Function(s) Path.GetFileName(s)).OrderBy(Function(s) s))
    End Sub

End Class
