Imports System.Text
Imports System.Text.RegularExpressions

Public Class ReportTests

    Private Shared Function Save(ByVal f As Form) As Boolean
        Dim btnSave = Buttons(f).FirstOrDefault(Function(b) b.Text = "Save")
        If btnSave Is Nothing Then Return False
        btnSave.PerformClick()
        Return True
    End Function

    Private Shared Function Buttons(ByVal ctl As Control) As IEnumerable(Of Button)
        Return ctl.Controls.OfType(Of Button).Concat(ctl.Controls.Cast(Of Control).SelectMany(AddressOf Buttons))
    End Function

    Private Shared Function PdfPages(ByVal frm As Form, ByVal strDir As String) As Integer
        Dim strFile = Path.Combine(strDir, "商品CSV取込処理_IB6201.PDF")
        File.Delete(strFile)
        Answer(AddressOf Save)
        Press(frm, Keys.F7)
        Return Regex.Matches(File.ReadAllText(strFile, Encoding.GetEncoding("ISO-8859-1")), "/Type\s*/Page\b(?!s)").Count
    End Function

    <Fact>
    Public Sub F7_writes_the_error_rows_as_PDF_pages_of_fifty_rows()
        Dim strDir = UseFolders()
        WriteInput(strDir, Enumerable.Range(1, 50).Select(Function(i) Line("9", CStr(4912345000200L + i), "店舗なし")).
                   Concat({Line("1", "4912345000103", "正しい行")}).ToArray())
        Dim frm = StartForm()
        Press(frm, Keys.F10)
        gstrIniPDF_PATH = strDir

        Assert.Equal(1, PdfPages(frm, strDir))
        gdtbDATA.Rows.Find(51)("ERR") = "M"
        Assert.Equal(2, PdfPages(frm, strDir))
        frm.Close()
        Fs_READ.Close()
    End Sub

    Private Shared Function Jobs() As Integer
        Dim prc = Process.Start(New ProcessStartInfo("lpstat", "-W all -o") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim strOut = prc.StandardOutput.ReadToEnd()
        prc.WaitForExit()
        Return strOut.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
    End Function

    <Fact>
    Public Sub F6_sends_a_job_to_the_default_printer()
        Dim strDir = UseFolders()
        WriteInput(strDir, Line("9", "4912345000110", "店舗なし"))
        Dim frm = StartForm()
        Press(frm, Keys.F10)
        Dim intJobs = Jobs()

        Press(frm, Keys.F6)

        Assert.Equal(intJobs + 1, Jobs())
        frm.Close()
        Fs_READ.Close()
    End Sub

End Class
