Imports System.Text
Imports System.Text.RegularExpressions

Public Class ReportTests

    ''' <summary>
    ''' Clicks the first button captioned Save anywhere inside the dialog, and gives False when the
    ''' dialog has none.
    ''' </summary>
    Private Shared Function Save(ByVal f As Form) As Boolean
        Dim btnSave = Found(Of Button)(f).FirstOrDefault(Function(b) b.Text = "Save")
        If btnSave Is Nothing Then Return False
        btnSave.PerformClick()
        Return True
    End Function

    ' Types a whole path into the chooser's file name, then saves.
    Private Shared Function SaveAs(ByVal strFile As String) As Func(Of Form, Boolean)
        Return Function(f)
                   ' The combo box already holding a .csv name is taken as the file name box.
                   Dim cboName = Found(Of ComboBox)(f).FirstOrDefault(Function(c) c.Text.EndsWith(".csv"))
                   If cboName Is Nothing Then Return False
                   cboName.Text = strFile
                   Return Save(f)
               End Function
    End Function

    Private Shared Function Found(Of T As Control)(ByVal ctl As Control) As IEnumerable(Of T)
        ' Searches the direct children of type T first, then repeats the search inside every
        ' child. This covers the whole tree below ctl, but not ctl itself.
        Return ctl.Controls.OfType(Of T).Concat(ctl.Controls.Cast(Of Control).SelectMany(AddressOf Found(Of T)))
    End Function

    <Fact>
    Public Sub F5_previews_the_error_rows_in_pages_of_fifty_rows()
        Dim strDir = UseFolders()
        WriteInput(strDir, {Line("1", "4912345000103", "正しい行")}.
                   Concat(Enumerable.Range(1, 51).Select(Function(i) Line("9", CStr(4912345000200L + i), "店舗なし"))).ToArray())
        Dim frm = StartForm()
        Press(frm, Keys.F10)
        Dim intPages As New List(Of Integer)
        Dim lstRows As List(Of DataRow) = Nothing

        Answer(Function(f)
                   Dim rpt = Application.OpenForms.OfType(Of mFrmRptPrint).FirstOrDefault()
                   If rpt Is Nothing Then Return False
                   ' The second PageDown stays on page index 1, because Next stops at the last
                   ' page, and PageUp goes back to 0.
                   For Each key In {Keys.PageDown, Keys.PageDown, Keys.PageUp}
                       PressInDialog(rpt, key)
                       intPages.Add(Found(Of PrintPreviewControl)(rpt).Single().StartPage)
                   Next
                   ' The private row list is read by reflection while the form is still open, to
                   ' see which rows were listed.
                   lstRows = GetType(mFrmRptPrint).GetField("mlstRows", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(rpt)
                   rpt.Close()
                   Return True
               End Function)
        Press(frm, Keys.F5)

        ' the second page is the last one
        Assert.Equal({1, 1, 0}, intPages)
        Assert.Equal(Enumerable.Range(2, 51), lstRows.Select(Function(r) CInt(r("LINE"))))
        frm.Close()
        Fs_READ.Close()
    End Sub

    <Fact>
    Public Sub F8_writes_the_error_rows_to_the_chosen_CSV_and_keeps_its_folder()
        Dim strDir = UseFolders()
        WriteInput(strDir, Line("1", "4912345000103", "正しい行"), Line("9", "4912345000042", "店舗なし"),
                   Line("1", "4912345000059", "日付の誤り", "20261332"))
        Dim frm = StartForm()
        Press(frm, Keys.F10)
        ' This is set to another folder first, so the later check proves the chosen file's folder
        ' was stored.
        gstrIniCSV_WRITE_PATHLast = AppDir

        Answer(SaveAs(Path.Combine(strDir, "エラー.csv")))
        Press(frm, Keys.F8)

        ' Expects a title, a blank line, the column heads with a trailing comma, then only the
        ' error rows in line order, with both tax columns empty.
        Assert.Equal({"商品CSV取込処理エラーリスト(IB6201)", "",
                      "行,ｴﾗｰ場所,エラー内容,店舗ｺｰﾄﾞ,JANｺｰﾄﾞ,商品ｺｰﾄﾞ,IBIC大分類ｺｰﾄﾞ,IBIC中分類ｺｰﾄﾞ,店大分類ｺｰﾄﾞ,店中分類ｺｰﾄﾞ,仕入先ｺｰﾄﾞ,メーカーｺｰﾄﾞ,税区分,日付,時刻,商品名,商品略称,上代,下代,上代税,下代税,送信担当者ｺｰﾄﾞ,",
                      "2,店舗ｺｰﾄﾞ,マスターにありません。,9,4912345000042,A1,10,11,1,101,1001,501,1,20261215,90000,店舗なし,ｼｮｳﾋﾝ,1000,700,,,1,",
                      "3,日付,日付エラーです。,1,4912345000059,A1,10,11,1,101,1001,501,1,20261332,90000,日付の誤り,ｼｮｳﾋﾝ,1000,700,,,1,"},
                     File.ReadAllLines(Path.Combine(strDir, "エラー.csv"), Encoding.Default))
        Assert.Equal(strDir, gstrIniCSV_WRITE_PATHLast)
        frm.Close()
        Fs_READ.Close()
    End Sub

    Private Shared Function PdfPages(ByVal frm As Form, ByVal strDir As String) As Integer
        Dim strFile = Path.Combine(strDir, "商品CSV取込処理_IB6201.PDF")
        ' Deleting first keeps an older file from being counted if F7 writes nothing.
        File.Delete(strFile)
        Answer(AddressOf Save)
        Press(frm, Keys.F7)
        ' Latin-1 maps every byte to one character, so the binary PDF is read whole. The lookahead
        ' keeps /Pages, the page tree, out of the count.
        Return Regex.Matches(File.ReadAllText(strFile, Encoding.GetEncoding("ISO-8859-1")), "/Type\s*/Page\b(?!s)").Count
    End Function

    <Fact>
    Public Sub F7_writes_the_error_rows_as_PDF_pages_of_fifty_rows()
        Dim strDir = UseFolders()
        ' Fifty error rows fill exactly one page, and the good row at the end adds none.
        WriteInput(strDir, Enumerable.Range(1, 50).Select(Function(i) Line("9", CStr(4912345000200L + i), "店舗なし")).
                   Concat({Line("1", "4912345000103", "正しい行")}).ToArray())
        Dim frm = StartForm()
        Press(frm, Keys.F10)
        gstrIniPDF_PATH = strDir

        Assert.Equal(1, PdfPages(frm, strDir))
        ' Marking the good row as an error makes 51 rows, one more than a page holds. Each print
        ' rebuilds its row list from gdtbDATA, so no new F10 is needed.
        gdtbDATA.Rows.Find(51)("ERR") = "M"
        Assert.Equal(2, PdfPages(frm, strDir))
        frm.Close()
        Fs_READ.Close()
    End Sub

    Private Shared Function Jobs() As Integer
        ' lpstat -W all -o lists one job per line, completed ones included, so the count grows by
        ' one for each job sent.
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
