''' <summary>
''' Checks what the form does on start: masters are loaded and the header and function keys are set,
''' a broken layout closes the form after its message, an off key does nothing, and the Shift row
''' opens the settings.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Start_loads_masters_and_fills_header()
        Dim frm = StartForm()

        Assert.Equal(2, gdtbTenpo.Rows.Count)
        Assert.Equal(2, gdtbTanto.Rows.Count)
        Assert.Equal(3, gdtbbumon.Rows.Count)
        Assert.Equal(2, gdtbSiire.Rows.Count)
        Assert.Equal(2, gdtbmaker.Rows.Count)
        Assert.Equal({"商品CSV取込処理", "サンプル商事", "店舗番号:", "1", "1", "山田 太郎"},
                     {frm.CntHP.mcntHP_NAME(0), frm.CntHP.mcntHP_NAME(1), frm.CntHP.mcntHP_NAME(3),
                      frm.CntHP.mcntHP_NAME(4), frm.CntHP.mcntHP_NAME(8), frm.CntHP.mcntHP_NAME(9)})
        Assert.StartsWith("Ver ", frm.CntHP.mcntHP_NAME(2))
        Assert.EndsWith("GoodsData.csv", frm.txtRead_File.Text)
        Assert.Equal({True, True, False, True, True},
                     {frm.CntFP.mcntFPintF_FUNC(1), frm.CntFP.mcntFPintF_FUNC(10), frm.CntFP.mcntFPintF_FUNC(12),
                      frm.CntFP.mcntFPintF_FUNC(13), frm.CntFP.mcntFPintF_FUNC(17)})
        frm.Close()
    End Sub

    <Fact>
    Public Sub A_layout_that_cannot_be_read_shows_its_message_and_closes_the_form()
        UseFolders()
        Dim bytLayout = File.ReadAllBytes(LayoutFile)
        ' An unclosed element makes the layout unreadable.
        File.WriteAllText(LayoutFile, "<XmlData><Xml名称>", ShiftJIS)
        Dim strMsg As String = Nothing
        ' Registered before StartForm because the message appears while the form is starting;
        ' every form but the main one is closed and its title kept.
        Answer(Function(f)
                   If TypeOf f Is mFrmIB6201 Then Return False
                   strMsg = f.Text
                   f.Close()
                   Return True
               End Function)
        Try
            Dim frm = StartForm()

            Assert.Equal("IB6201", strMsg)
            ' After the message the form disposes itself rather than staying open.
            Assert.True(frm.IsDisposed)
        Finally
            File.WriteAllBytes(LayoutFile, bytLayout)
        End Try
    End Sub

    <Fact>
    Public Sub A_key_that_is_off_does_nothing_and_the_Shift_row_opens_the_settings()
        Dim frm = StartForm()
        Dim blnSettings As Boolean

        ' F12 is off (entry 12 of mcntFPintF_FUNC is False at start), so pressing it must leave
        ' lblSYOHN_Co empty.
        Press(frm, Keys.F12)
        Assert.Equal("", frm.lblSYOHN_Co.Text)

        Answer(Function(f)
                   If TypeOf f IsNot FrmIB6201_設定 Then Return False
                   blnSettings = True
                   f.Close()
                   Return True
               End Function)
        ' Shift is pressed first to switch to the Shift row, where F5 opens the settings.
        Press(frm, Keys.ShiftKey)
        Press(frm, Keys.F5)
        Assert.True(blnSettings)
        frm.Close()
    End Sub

End Class
