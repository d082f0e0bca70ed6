Imports System.Text

Public Class RunTests

    <Fact>
    Public Sub Unattended_run_writes_the_products_splits_the_file_and_logs()
        Dim strDir = UseFolders()
        Dim lngNew As Long = 4900000000000L + Date.Now.Ticks Mod 99999999999L
        Dim strDay As String = Format(Now, "yyyyMMdd")
        WriteInput(strDir, Line("1", lngNew, "新しい商品"), Line("1", lngNew, "新しい商品"),
                   Line("1", "4901234567894", "変更後の商品名"), Line("9", "4912345000066", "店舗なし"))

        Dim prc = Process.Start(New ProcessStartInfo("mono", "IB6201.exe 1") With {.WorkingDirectory = AppDir, .UseShellExecute = False})
        Assert.True(prc.WaitForExit(120000))

        ' the second insert of the same new product is refused and the row after it is still written
        Assert.Equal("新しい商品", Scalar("SELECT NM FROM SYOHN WHERE KAISYA = 1 AND TENPO = 1 AND CD = @P0", lngNew))
        Assert.Equal(1100D, CDec(Scalar("SELECT UKINS FROM SYOHN WHERE KAISYA = 1 AND TENPO = 1 AND CD = @P0", lngNew)))
        Assert.Equal("1,3", Scalar("SELECT STRING_AGG(SNDKBN::TEXT, ',' ORDER BY SNDKBN) FROM SYOHNSND WHERE CD = @P0", lngNew))
        Assert.Equal("変更後の商品名", Scalar("SELECT NM FROM SYOHN WHERE CD = 4901234567894"))
        Assert.Equal(20260101, Scalar("SELECT INSDATE FROM SYOHN WHERE CD = 4901234567894"))

        Dim strOK = File.ReadAllLines(Path.Combine(strDir, "CSV_OK", "OK_File_" & strDay & ".csv"), Encoding.Default)
        Dim strNG = File.ReadAllLines(Path.Combine(strDir, "CSV_NG", "NG_File.csv"), Encoding.Default)
        Assert.Equal(2, strOK.Length)
        Assert.All(strOK, Sub(s) Assert.StartsWith("正常更新," & strDay & ",", s))
        Assert.Equal({"エラー,商品MF,S,1," & lngNew, "エラー,店舗ｺｰﾄﾞ,M,9,4912345000066"},
                     strNG.Select(Function(s) String.Join(",", s.Split(","c).Take(5))))
        Assert.False(File.Exists(Path.Combine(strDir, "CSV", "GoodsData.csv")))

        Dim strLog = File.ReadAllText(Path.Combine(AppDir, "LOG", "LOG_" & strDay & ".log"), Encoding.Default)
        Assert.Matches("自動実行開始しました。[\s\S]*商品を 1 追加しました。[\s\S]*自動実行終了しました。", strLog)
        Assert.Contains("IB6201 更新処理に失敗しました。",
                        File.ReadAllText(Path.Combine(AppDir, "LOG", "ERR_" & strDay & ".log"), Encoding.Default))
    End Sub

End Class
