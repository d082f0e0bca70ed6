''' <summary>
''' Drives the form's read step and the tax helper. The first test writes five input lines: a good
''' row, an unknown store, a bad date, a three-field line and a full line given by hand. It presses
''' F10, then checks each row's error code and place in gdtbDATA in LINE order, the first row's
''' tax-in prices, the read, OK and NG counts of 5, 2 and 3, and which function keys are left on.
''' The second test runs subTAXIN for rounding kinds 0 to 2 on 99 at 10 and 101 at 8.
''' </summary>
Public Class ReadTests

    <Fact>
    Public Sub F10_checks_each_row_and_computes_the_tax_in_prices()
        Dim strDir = UseFolders()
        WriteInput(strDir, Line("1", "4912345000035", "正しい行"), Line("9", "4912345000042", "店舗なし"),
                   Line("1", "4912345000059", "日付の誤り", "20261332"), "1,2,3",
                   "1,4912345000066,A1,B10,11,C1,101,1001,501,1,20261215,90000,英字の分類,ｴｲｼﾞ,1000,700,T1")
        Dim frm = StartForm()

        Press(frm, Keys.F10)

        Dim rows = gdtbDATA.Select("", "LINE")
        Assert.Equal({"O", "M", "D", "X", "O"}, rows.Select(Function(r) CStr(r("ERR"))))
        Assert.Equal({" ", "店舗ｺｰﾄﾞ", "日付", "全体", " "}, rows.Select(Function(r) CStr(r("ERRNAME"))))
        Assert.Equal(1100D, rows(0)("UKINS"))
        Assert.Equal(770D, rows(0)("DKINS"))
        Assert.Equal({"5", "2", "3"}, {frm.lblRead_Co.Text, frm.lblOK_Co.Text, frm.lblNG_Co.Text})
        Assert.True(frm.CntFP.mcntFPintF_FUNC(12))
        Assert.True(frm.CntFP.mcntFPintF_FUNC(8))
        Assert.False(frm.CntFP.mcntFPintF_FUNC(10))
        frm.Close()
        Fs_READ.Close()
    End Sub

    <Fact>
    Public Sub Tax_in_price_is_rounded_by_the_system_rounding_kind()
        Dim objTax As New cls共通.mclsTAX With {.mintTAX = 10}
        Dim decIn As New List(Of Decimal)

        For intType = 0 To 2
            For Each decOut In {99D, 101D}
                objTax.mintInType = intType
                objTax.mintTAX = If(decOut = 99D, 10, 8)
                objTax.mdecTAXOutData = decOut
                objTax.subTAXIN()
                decIn.Add(objTax.mdecTAXInData)
            Next
        Next

        ' 108.9 and 109.08: down, half up, up
        Assert.Equal({108D, 109D, 109D, 109D, 109D, 110D}, decIn)
    End Sub

End Class
