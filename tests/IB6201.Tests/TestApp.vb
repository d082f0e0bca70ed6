Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the form as Sub Main does, points its layout at the test's folders and answers its
''' modal dialogs.
''' </summary>
Friend Module TestApp

    Friend ReadOnly AppDir As String = Application.StartupPath
    Friend ReadOnly LayoutFile As String = Path.Combine(AppDir, "INI", "IB6201_商品CSV取込.xml")
    Friend ReadOnly SettingsFile As String = Path.Combine(AppDir, "INI", "CommDB.xml")
    Friend ReadOnly ShiftJIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    Friend Const DB As String = "Host=localhost;Database=ib6201;Username=ib6201;Password=ib6201"

    ''' <summary>Gives the module the state of a new process, then shows the form.</summary>
    Friend Function StartForm() As mFrmIB6201
        gobjTenpo = New clsTENPO.mclsTENPO
        gobjTanto = New clsTANTO.mclsTANTO
        gobjSystm = New clsSYSTM.mclsSYSTM
        gobjCommDB = New clsCommDB.mclsCommDB
        gobjBUMON = New clsBUMON.mclsBUMON
        gobjTaxmf = New clsTAXMF.mclsTAXMF
        gobjSyohn = New clsSYOHN.mclsSYOHN
        gobjSIIRE = New clsSIIRE.mclsSIIRE
        gobjMAKER = New clsMAKER.mclsMAKER
        gobjPassWord = New frmPASSWORD_IN.mfrmPASSWORD_IN
        gdtbTenpo = New DataTable
        gdtbTanto = New DataTable
        gdtbbumon = New DataTable
        gdtbSiire = New DataTable
        gdtbmaker = New DataTable
        gdtbDATA = New DataTable
        gintMax_colam = 0
        gblnAutoRun = False

        Dim frm As New mFrmIB6201
        frm.Show()
        Pump()
        Return frm
    End Function

    Friend Sub Pump(Optional ByVal intTimes As Integer = 20)
        For i = 1 To intTimes
            Application.DoEvents()
            Thread.Sleep(10)
        Next
    End Sub

    ''' <summary>Presses a key as the keyboard does: through the form's KeyDown.</summary>
    Friend Sub Press(ByVal frm As Form, ByVal key As Keys)
        PressInDialog(frm, key)
        Pump()
    End Sub

    ''' <summary>Presses a key without pumping, as a dialog's answer must.</summary>
    Friend Sub PressInDialog(ByVal frm As Form, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(frm, {New KeyEventArgs(key)})
    End Sub

    ''' <summary>
    ''' Writes the layout file with the read, OK and error folders in a new temporary folder and
    ''' returns that folder; the default layout is the form's own, written at its first start.
    ''' </summary>
    Friend Function UseFolders() As String
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "IB6201_" & Guid.NewGuid().ToString("N"))
        If Not File.Exists(LayoutFile) Then
            StartForm().Close()
        End If
        Dim strXml As String = File.ReadAllText(LayoutFile, ShiftJIS)
        strXml = Regex.Replace(strXml, "(<Xml読込ファイル>)[^,]*", "$1" & strDir & "/CSV")
        strXml = Regex.Replace(strXml, "(<Xml正常ファイル>)[^,]*", "$1" & strDir & "/CSV_OK")
        strXml = Regex.Replace(strXml, "(<Xmlエラーファイル>)[^,]*", "$1" & strDir & "/CSV_NG")
        File.WriteAllText(LayoutFile, strXml, ShiftJIS)
        For Each strSub In {"CSV", "CSV_OK", "CSV_NG"}
            Directory.CreateDirectory(Path.Combine(strDir, strSub))
        Next
        Return strDir
    End Function

    ''' <summary>Writes the input file in the encoding the form reads, with a title line.</summary>
    Friend Sub WriteInput(ByVal strDir As String, ParamArray strLines() As String)
        File.WriteAllLines(Path.Combine(strDir, "CSV", "GoodsData.csv"),
                           {"店舗,JAN,商品,IB大,IB中,大,中,仕入先,メーカー,税,日付,時刻,商品名,略称,上代,下代,担当"}.Concat(strLines),
                           Encoding.Default)
    End Sub

    ''' <summary>A data line of the default layout.</summary>
    Friend Function Line(ByVal strTenpo As String, ByVal strJan As String, ByVal strNm As String,
                         Optional ByVal strDate As String = "20261215", Optional ByVal strUkin As String = "1000") As String
        Return String.Join(",", {strTenpo, strJan, "A1", "10", "11", "1", "101", "1001", "501", "1", strDate, "90000",
                                 strNm, "ｼｮｳﾋﾝ", strUkin, "700", "1"})
    End Function

    ''' <summary>
    ''' Answers the modal dialogs that the next actions open, in turn: each step gets the topmost
    ''' form and returns True when it was the one it answers.
    ''' </summary>
    Friend Function Answer(ParamArray steps() As Func(Of Form, Boolean)) As Queue(Of Func(Of Form, Boolean))
        Dim queue As New Queue(Of Func(Of Form, Boolean))(steps)
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler tmr.Tick,
            Sub()
                If queue.Count = 0 Then
                    tmr.Stop()
                ElseIf Application.OpenForms.Count > 0 AndAlso
                       queue.Peek()(Application.OpenForms(Application.OpenForms.Count - 1)) Then
                    queue.Dequeue()
                End If
            End Sub
        tmr.Start()
        Return queue
    End Function

    ' Reads one value; the values are bound to :P0, :P1 and so on.
    Friend Function Scalar(ByVal strSQL As String, ParamArray objValues() As Object) As Object
        Using cnn As New Npgsql.NpgsqlConnection(DB)
            cnn.Open()
            Dim cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
            For i = 0 To objValues.Length - 1
                cmd.Parameters.AddWithValue("P" & i, objValues(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

End Module
