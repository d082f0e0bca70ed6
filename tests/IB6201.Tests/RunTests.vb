Imports System.Text

Public Class RunTests

    ''' <summary>
    ''' Today's date as yyyyMMdd, the date part of the log and OK file names.
    ''' </summary>
    Private Shared ReadOnly strDay As String = Format(Now, "yyyyMMdd")

    Private Shared Function NewJan() As Long
        ' Gives a 13-digit code starting with 49 that changes with the clock, so separate runs use
        ' different codes. The remainder keeps it below 4999999999999.
        Return 4900000000000L + Date.Now.Ticks Mod 99999999999L
    End Function

    ' The part of a log file that the run adds.
    Private Shared Function LogAfter(ByVal strPrefix As String, ByVal run As Action) As String
        Dim strFile = Path.Combine(AppDir, "LOG", strPrefix & strDay & ".log")
        ' Takes the length of the text already there, or 0 when there is no file, so the Substring
        ' below returns only what the run added.
        Dim intOld = If(File.Exists(strFile), File.ReadAllText(strFile, Encoding.Default).Length, 0)
        run()
        Return File.ReadAllText(strFile, Encoding.Default).Substring(intOld)
    End Function

    Private Shared Sub RunUnattended()
        Dim prc = Process.Start(New ProcessStartInfo("mono", "IB6201.exe 1") With {.WorkingDirectory = AppDir, .UseShellExecute = False})
        ' Waits two minutes at most, so a run that hangs fails the test instead of blocking it.
        Assert.True(prc.WaitForExit(120000))
    End Sub

    <Fact>
    Public Sub F12_writes_the_valid_rows_splits_the_file_and_deletes_it()
        Dim strDir = UseFolders()
        Dim lngNew = NewJan()
        Dim strNM = "変更後 " & lngNew
        ' Writes a new code, an existing code with a new name, and a row with an unknown store.
        WriteInput(strDir, Line("1", lngNew, "新しい商品"), Line("1", "4901234567894", strNM), Line("9", "4912345000066", "店舗なし"))
        Dim frm = StartForm()
        Press(frm, Keys.F10)

        Press(frm, Keys.F12)

        Assert.Equal("新しい商品", Scalar("SELECT NM FROM SYOHN WHERE KAISYA = 1 AND TENPO = 1 AND CD = @P0", lngNew))
        Assert.Equal(1100D, CDec(Scalar("SELECT UKINS FROM SYOHN WHERE CD = @P0", lngNew)))
        Assert.Equal(strNM, Scalar("SELECT NM FROM SYOHN WHERE CD = 4901234567894"))
        ' The changed row keeps its earlier INSDATE, so an update leaves the insert date alone.
        Assert.Equal(20260101, Scalar("SELECT INSDATE FROM SYOHN WHERE CD = 4901234567894"))
        For Each strSND In {"新しい商品", strNM}
            ' Each product gets send rows of kinds 1 and 3.
            Assert.Equal("1,3", Scalar("SELECT STRING_AGG(SNDKBN::TEXT, ',' ORDER BY SNDKBN) FROM SYOHNSND WHERE CD IN (@P0, 4901234567894) AND NM = @P1",
                                       lngNew, strSND))
        Next
        Dim strOK = File.ReadAllLines(Path.Combine(strDir, "CSV_OK", "OK_File_" & strDay & ".csv"), Encoding.Default)
        Assert.Equal(2, strOK.Length)
        ' Expects two OK lines, each starting with the result and today's date.
        Assert.All(strOK, Sub(s) Assert.StartsWith("正常更新," & strDay & ",", s))
        Assert.Equal({"エラー,店舗ｺｰﾄﾞ,M,9,4912345000066"},
                     File.ReadAllLines(Path.Combine(strDir, "CSV_NG", "NG_File.csv"), Encoding.Default).
                         Select(Function(s) String.Join(",", s.Split(","c).Take(5))))
        ' The input is deleted after a full success, and the next tests check that it is kept
        ' otherwise.
        Assert.False(File.Exists(Path.Combine(strDir, "CSV", "GoodsData.csv")))
        Assert.Equal("2", frm.lblSYOHN_Co.Text)
        frm.Close()
    End Sub

    <Fact>
    Public Sub F12_keeps_the_input_when_the_OK_file_cannot_be_written()
        Dim strDir = UseFolders()
        ' Without the CSV_OK folder, the OK file cannot be written.
        Directory.Delete(Path.Combine(strDir, "CSV_OK"))
        WriteInput(strDir, Line("1", "4901234567894", "正常フォルダーなし"))
        Dim frm = StartForm()
        Press(frm, Keys.F10)

        Press(frm, Keys.F12)

        ' The database change is still made, yet the input file stays in place.
        Assert.Equal("正常フォルダーなし", Scalar("SELECT NM FROM SYOHN WHERE CD = 4901234567894"))
        Assert.True(File.Exists(Path.Combine(strDir, "CSV", "GoodsData.csv")))
        frm.Close()
    End Sub

    <Fact>
    Public Sub Unattended_run_reads_writes_splits_logs_and_closes()
        Dim strDir = UseFolders()
        WriteInput(strDir, Line("1", NewJan(), "新しい商品"), Line("1", "4901234567894", "変更後の商品名"))

        Dim strLog = LogAfter("LOG_", AddressOf RunUnattended)

        ' The log must show the start, one insert, one change and the end, in that order.
        Assert.Matches("自動実行開始しました。[\s\S]*商品を 1 追加しました。[\s\S]*商品を 1 変更しました。[\s\S]*自動実行終了しました。", strLog)
        Assert.Equal(2, File.ReadAllLines(Path.Combine(strDir, "CSV_OK", "OK_File_" & strDay & ".csv")).Length)
        Assert.False(File.Exists(Path.Combine(strDir, "CSV", "GoodsData.csv")))
    End Sub

    <Fact>
    Public Sub A_refused_row_keeps_the_input_and_logs_the_failure_the_other_rows_are_written()
        Dim strDir = UseFolders()
        Dim lngNew = NewJan()
        ' Writes the new code twice: the second insert is refused, the first stays, and the row
        ' after the refusal is still written.
        WriteInput(strDir, Line("1", lngNew, "新しい商品"), Line("1", lngNew, "二度目"), Line("1", "4901234567894", "拒否の後の行"))

        Dim strErr = LogAfter("ERR_", AddressOf RunUnattended)

        Assert.Equal("新しい商品", Scalar("SELECT NM FROM SYOHN WHERE CD = @P0", lngNew))
        Assert.Equal("拒否の後の行", Scalar("SELECT NM FROM SYOHN WHERE CD = 4901234567894"))
        Assert.True(File.Exists(Path.Combine(strDir, "CSV", "GoodsData.csv")))
        ' When a row is refused, no OK file is written and the input is kept.
        Assert.False(File.Exists(Path.Combine(strDir, "CSV_OK", "OK_File_" & strDay & ".csv")))
        Assert.Contains("IB6201 更新処理に失敗しました。", strErr)
    End Sub

End Class
