' Imports a product CSV into the product master. A comma-separated layout read from an XML file
' defines which column holds which item and how each item is checked. F10 checks every data line
' of the input file against that layout and against master tables, filling gdtbDATA. F12 writes
' each passing row to the product master in its own transaction, and post-processing copies every
' input line to a dated OK file or to the error file. Between reading and post-processing the
' input, OK and error files stay open through the shared streams, and a first command-line field
' of "1" runs the same chain unattended.
Option Explicit On
Option Compare Binary


Imports System
Imports System.IO
Imports System.Data.OracleClient
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.Encoding

Imports System.Xml
Imports System.Xml.Serialization

Public Class mFrmIB6201

    ''' <summary>
    ''' True only when Load opened the connection itself, so FormClosed closes only a connection
    ''' this form opened.
    ''' </summary>
    Dim mblnDBOpen As Boolean
    Dim mstrCommand As String
    ''' <summary>
    ''' Begun per passing row in the execute step and handed to the product object before its write.
    ''' </summary>
    Dim mtrnOracle As OracleTransaction

    ''' <summary>
    ''' Saved enabled state of keys 1 to 24; subFkey_Function copies it to the panel, so a change
    ''' here shows only after that call.
    ''' </summary>
    Dim Fkey(24) As Boolean  '画面ファンクション制御
    ''' <summary>
    ''' While True, subTANTO_Get skips the staff check; it is set around the staff lookup dialog.
    ''' </summary>
    Dim mblnChk_Cancel As Boolean  '処理を行うチェックをする／しない 
    ''' <summary>
    ''' True until subTANTO_OK accepts a staff member.
    ''' </summary>
    Dim mblnERR_On As Boolean

    Dim mblnFButton_On As Boolean

    '同時処理用
    Dim mconCONTROL As New Control
    Dim mlbl処理区分 As New Label

    Dim mintBumon As Integer
    ''' <summary>
    ''' Tax number and URITAX of the department last looked up while reading, passed on to
    ''' FncTaxSyori.
    ''' </summary>
    Dim mintTaxKubn As Integer
    Dim mintTaxNo As Integer
    ''' <summary>
    ''' Taken from the system record at load, or 0 when none is found, and passed to the common tax
    ''' object as its input type.
    ''' </summary>
    Dim mintHasu As Integer

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    <STAThread()> _
    Public Shared Sub Main()
        ' Runs the message loop with this form as the main window.
        Application.Run(New mFrmIB6201)
    End Sub

#Region "クラス・オブジェクト定義"
    '*** Xmlデータクラス定義 ***
    Public Structure XmlData
        Dim Xml名称 As String
        Dim xmlTITLE As String

        Dim xml店舗 As String
        Dim xmlＪＡＮ As String

        Dim Xml商品 As String
        Dim XmlＩ大分類 As String
        Dim XmlＩ中分類 As String
        Dim Xml大分類 As String
        Dim Xml中分類 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String

        Dim Xml税区分 As String
        Dim Xml日付 As String
        Dim Xml時刻 As String
        Dim Xml商品名 As String
        Dim Xml商品略称 As String

        Dim Xml上代 As String
        Dim Xml下代 As String
        Dim Xml上代税 As String
        Dim Xml下代税 As String

        Dim Xml送信担当者 As String

        Dim Xml読込ファイル As String
        Dim Xml正常ファイル As String
        Dim Xmlエラーファイル As String

        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xmlプリンター As String
    End Structure
    ''' <summary>
    ''' Holds the layout strings; replaced by deserialization, or by the defaults when no XML file
    ''' exists.
    ''' </summary>
    Public mXml画面定義 As New XmlData

    ''' <summary>
    ''' Appended to the startup path; the file is created with default contents when absent.
    ''' </summary>
    Public mstr画面定義_File As String = "\INI\IB6201_商品CSV取込.xml"
    Public mstrXml画面定義_File As String

    '*** ユーザ文字コード ***
    Public Shift_JIS As Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    '*** シリアライザの定義　型を指定　***
    Public serializer As New XmlSerializer(GetType(XmlData))

#End Region

#Region "起動時処理"
    Private Sub mFrmIB6201_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The version shows in the header panel.
        gstrVER = "Ver " & _
        Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath

        'CommMainのモジュール名称セット
        gobjCommDB.mstrPATH = gstrAPL_PATH
        '共通クラス 各種初期設定 取得

        If Not gobjCommDB.pfc共通開始() Then
            ' End stops the program here, so nothing below runs when the common start-up fails.
            MsgBox("プログラム開始できませんでした。強制終了いたします。",
                MsgBoxStyle.OkOnly)
            End   '処理終了
        End If

        ' A closed shared connection is opened through the common object and adopted by this form,
        ' which then also closes it on exit; an already open one is handed to the common object
        ' and left open.
        If mcnnMate.State = ConnectionState.Closed Then
            'データベースオープン
            If Not gobjCommDB.pfcDBOpen() Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。",
                       MsgBoxStyle.OkOnly)
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True

        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' Every master object must share this connection and common object before Shown loads the
        ' master tables and reading runs lookups through them.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate        '2009/12 ｵﾗｸﾙ10g対応
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate        '2009/12 ｵﾗｸﾙ10g対応
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate        '2009/12 ｵﾗｸﾙ10g対応
        gobjBUMON.mcnnMate = gobjCommDB.mcnnMate        '2009/12 ｵﾗｸﾙ10g対応
        gobjTaxmf.mcnnMate = gobjCommDB.mcnnMate        '2009/12 ｵﾗｸﾙ10g対応
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate        '2009/12 ｵﾗｸﾙ10g対応
        gobjSIIRE.mcnnMate = gobjCommDB.mcnnMate        '2009/12 ｵﾗｸﾙ10g対応
        gobjMAKER.mcnnMate = gobjCommDB.mcnnMate        '2009/12 ｵﾗｸﾙ10g対応

        gobjTenpo.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjBUMON.mobjcommDB = gobjCommDB
        gobjTaxmf.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSIIRE.mobjcommDB = gobjCommDB
        gobjMAKER.mobjcommDB = gobjCommDB

        ' The start date and time are read only after pfcGetSysdate has refreshed them.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE

        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' Copies each initial setting into the module globals; the staff, level and last-path
        ' values are written back in FormClosed.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gstrName = gstrIni名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintIni複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage


        ' mintHasu stays 0 when no system record exists for the company.
        mintHasu = 0
        With gobjSystm
            .subシステム_Clear_All()

            '会社コードセット
            .mudtSYSTM(0).mintKAISYA = gintIni会社
            If .fncシステム_get Then
                mintHasu = .mudtSYSTM(0).mintHASU
            End If
        End With

    End Sub

#End Region

#Region "Shown処理"
    Private Sub FrmIB6201_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown


        ' Clears all 81 update-enable flags of the product object.
        For i = 0 To 80
            gobjSyohn.mbln有効(i) = False
        Next

        ' The command line must be read before the layout, because subXml_to_項目Data parses it to
        ' decide on auto-run.
        mstrCommand = Command()

        subXml_画面定義_Read()
        ' A layout that could not be read has closed the form, and FormClosed has cleared the
        ' common objects that the lines below use.
        If gobjCommDB Is Nothing Then Exit Sub

        ' ヘッダー設定
        gHeaderTitle = gudt項目Data(1).strName

        ' With the default layout these become c:\CSV\GoodsData.csv,
        ' c:\CSV_OK\OK_File_yyyyMMdd.csv with today's date, and c:\CSV_NG\NG_File.csv, so a new OK
        ' file starts each day while the error file name stays fixed.
        gstrReadFile = gudt項目Data(51).strDummy & "\" & gudt項目Data(51).strName & ".csv"
        gstrOKFile = gudt項目Data(52).strDummy & "\" & gudt項目Data(52).strName & "_" & Format(Now(), "yyyyMMdd") & ".csv"
        gstrNGFile = gudt項目Data(53).strDummy & "\" & gudt項目Data(53).strName & ".csv"

        ' Header fields: 0 title, 1 program name, 2 version, 3 to 8 labels and values for store,
        ' terminal and staff; field 9 later takes the staff name.
        CntHP.mcntHP_Init()
        CntFP.mcntFP_Init()

        CntHP.mcntHP_NAME(0) = gHeaderTitle
        CntHP.mcntHP_NAME(1) = gstrName
        CntHP.mcntHP_NAME(2) = gstrVER
        CntHP.mcntHP_NAME(3) = "店舗番号:"
        CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
        CntHP.mcntHP_NAME(5) = "端末番号:"
        CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
        CntHP.mcntHP_NAME(7) = "担当者:"
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

        CntHP.mcntHP_Disp()

        ' Only F1, F10, Shift+F1 and Shift+F5 start enabled; the other keys are switched on by
        ' later steps.
        CntFP.mcntFPintF_FUNC(0) = True
        ' F01 終了
        CntFP.mcntFPintF_FUNC(1) = True
        CntFP.mcntFPstrL_NAME(1) = "F1"
        CntFP.mcntFPstrB_NAME(1) = "終了"
        CntFP.mcntFPcolBColor(1) = Color.LightCoral
        CntFP.mcntFPcolFColor(1) = Color.Black

        ' F03 中止
        CntFP.mcntFPintF_FUNC(3) = False
        CntFP.mcntFPstrL_NAME(3) = "F3"
        CntFP.mcntFPstrB_NAME(3) = "中止"
        CntFP.mcntFPcolBColor(3) = Color.LightPink
        CntFP.mcntFPcolFColor(3) = Color.Red

        ' F05 エラー表示

        CntFP.mcntFPintF_FUNC(5) = False
        CntFP.mcntFPstrL_NAME(5) = "F5"
        CntFP.mcntFPstrB_NAME(5) = "ｴﾗｰ表示"
        CntFP.mcntFPcolBColor(5) = gcolBフリー
        CntFP.mcntFPcolFColor(5) = gcolFフリー

        ' F06 エラー印字
        CntFP.mcntFPintF_FUNC(6) = False
        CntFP.mcntFPstrL_NAME(6) = "F6"
        CntFP.mcntFPstrB_NAME(6) = "ｴﾗｰ印字"
        CntFP.mcntFPcolBColor(6) = gcolB新規
        CntFP.mcntFPcolFColor(6) = gcolF新規
        '
        ' F07 エラーＰＤＦ
        CntFP.mcntFPintF_FUNC(7) = False
        CntFP.mcntFPstrL_NAME(7) = "F7"
        CntFP.mcntFPstrB_NAME(7) = "ｴﾗｰＰＤＦ"
        CntFP.mcntFPcolBColor(7) = gcolB変更
        CntFP.mcntFPcolFColor(7) = gcolF変更

        ' F08 エラーＣＳＶ
        CntFP.mcntFPintF_FUNC(8) = False
        CntFP.mcntFPstrL_NAME(8) = "F8"
        CntFP.mcntFPstrB_NAME(8) = "ｴﾗｰＣＳＶ"
        CntFP.mcntFPcolBColor(8) = gcolB削除
        CntFP.mcntFPcolFColor(8) = gcolF削除

        ' F09 定義確認

        CntFP.mcntFPintF_FUNC(9) = False
        CntFP.mcntFPstrL_NAME(9) = "F9"
        CntFP.mcntFPstrB_NAME(9) = "定義確認"
        CntFP.mcntFPcolBColor(9) = gcolB印字
        CntFP.mcntFPcolFColor(9) = gcolF印字


        ' F10　読込
        CntFP.mcntFPintF_FUNC(10) = True
        CntFP.mcntFPstrL_NAME(10) = "F10"
        CntFP.mcntFPstrB_NAME(10) = "読込"
        CntFP.mcntFPcolBColor(10) = Color.LightGray
        CntFP.mcntFPcolFColor(10) = Color.Black

        '' F11 検索
        CntFP.mcntFPintF_FUNC(11) = False
        CntFP.mcntFPstrL_NAME(11) = "F11"
        CntFP.mcntFPstrB_NAME(11) = "検索"
        CntFP.mcntFPcolBColor(11) = Color.LightGray
        CntFP.mcntFPcolFColor(11) = Color.Black

        '' F12 実行
        CntFP.mcntFPintF_FUNC(12) = False
        CntFP.mcntFPstrL_NAME(12) = "F12"
        CntFP.mcntFPstrB_NAME(12) = "実行"
        CntFP.mcntFPcolBColor(12) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(12) = Color.DarkGreen

        '' SHIFT+F01 担当者
        CntFP.mcntFPintF_FUNC(13) = True
        CntFP.mcntFPstrL_NAME(13) = "F1 "
        CntFP.mcntFPstrB_NAME(13) = "担当者"
        CntFP.mcntFPcolBColor(13) = Color.LightGray
        CntFP.mcntFPcolFColor(13) = Color.Black

        '' SHIFT+F09 定義変更
        CntFP.mcntFPintF_FUNC(21) = False
        CntFP.mcntFPstrL_NAME(21) = "F9 "
        CntFP.mcntFPstrB_NAME(21) = "定義変更"
        CntFP.mcntFPcolBColor(21) = Color.LightPink
        CntFP.mcntFPcolFColor(21) = Color.Red

        '' SHIFT+F05 設定
        CntFP.mcntFPintF_FUNC(17) = True
        CntFP.mcntFPstrL_NAME(17) = "F5 "
        CntFP.mcntFPstrB_NAME(17) = "設定"
        CntFP.mcntFPcolBColor(17) = Color.LightGray
        CntFP.mcntFPcolFColor(17) = Color.Black

        ' ＦキーのON/OFF状態の退避
        For intI = 1 To 24
            ' The starting states are saved so subFkey_Function can restore them after dialogs.
            Fkey(intI) = CntFP.mcntFPintF_FUNC(intI)
        Next

        CntFP.cntsubFP_Disp(1)

        ' Resets labels, counts and keys, and warns when an error file is already present.
        sub画面初期化()

        ' Old OK files are pruned at each start, before a new one can be written.
        SubOK_FIle_Delete()

        mblnChk_Cancel = False
        ' Checks the staff code from the settings without asking for a password; an unknown code
        ' opens the staff lookup.
        subTANTO_Get(False) '担当者のチェック


        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

        ' Repeats until the header holds a positive staff code, so the form does not go on without
        ' a staff member.
        While CLng(CntHP.mcntHP_NAME(8)) <= 0
            subTANTO_Get(False)
        End While

        CntHP.mcntHP_Disp()

        ' The master tables and the data table must exist before any read, because the checks
        ' search them.
        SubDataTable_set()

        ' Unattended run: the write step runs only when at least one line passed, and
        ' post-processing only when every write succeeded; results go to the log and the form then
        ' closes.
        If gblnAutoRun Then
            gobjCommDB.psbログ出力("自動実行開始しました。")
            If FncCSV読込処理() Then
                If gintOK_Co > 0 Then
                    If Fnc実行処理() Then

                        FncCSV後処理()

                    Else
                        gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "更新処理に失敗しました。")
                    End If
                Else
                    gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "更新データーはありませんでした。")
                End If
            End If
            gobjCommDB.psbログ出力("自動実行終了しました。")
            Me.Close()
        End If

    End Sub

    '初期設定のメニューのモードに応じてFキーの設定処理 
    Private Sub subFkey_Function()
        Dim intI As Integer
        ' Copies the saved states of keys 1 to 24 to the panel and redraws it in its unshifted
        ' mode.
        For intI = 1 To 24
            CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
        Next
        CntFP.cntsubFP_Disp(1)
    End Sub


    Private Sub subTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        mconCONTROL = Me.ActiveControl

    End Sub


    Private Sub FrmIB6201_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Holding Shift switches the panel to mode 2, and releasing it in KeyUp returns it to mode
        ' 1.
        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(2)

        ElseIf e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then         'ファンクションキー処理用
            ' Maps F1 to 1 up to F24 to 24 by key-code offset, e.g. F10 gives 10.
            CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)

            ''テキストボックス検索用
        ElseIf e.KeyCode = Keys.Home Then

        End If

    End Sub

    Private Sub subForcus実行(ByVal intTabIndex As Integer)

    End Sub

    Private Sub FrmIB6201_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(1)
        End If
        ' Every key release is marked handled.
        e.Handled = True
    End Sub

    '*◇******************************************************************************************
    Private Sub CntFP_cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse
    End Sub

    'ファンクションキー
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        ' Dispatches on the key number raised by the panel: 1 close, 3 reset, 5 to 8 error output,
        ' 10 read, 12 write, 13 staff, 17 settings; other numbers do nothing.
        Select Case e
            Case 1
                Me.Close()
            Case 3              '中止
                'チェック中止
                sub画面初期化()

            Case 5              ' エラー表示
                ' 印字

                Dim FrmRpt As New mFrmRptPrint
                ' gintPrintType is set before the report dialog opens: 1 here, 2 for F6, and 3 for
                ' F7 once a PDF file has been chosen.
                gintPrintType = 1
                FrmRpt.ShowDialog()
                FrmRpt = Nothing

            Case 6
                Dim frm As New mFrmRptPrint
                gintPrintType = 2
                With gobjCommDB
                    ' Messages 24 and 25 are shown before and after the print dialog.
                    If .FncGET_MSG(24, 24) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)
                CntFP.Refresh()
                frm.ShowDialog()
                frm = Nothing
                With gobjCommDB
                    If .FncGET_MSG(25, 25) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)
                Exit Sub

            Case 7
                '印字
                Dim FrmRpt1 As New mFrmRptPrint
                With gobjCommDB
                    If .FncGET_MSG(28, 28) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)

                Dim intMsgstatus As Integer

                ' The PDF report opens only when the save dialog returned status 0.
                intMsgstatus = subPDFFile_Out()
                If intMsgstatus = 0 Then

                    gintPrintType = 3
                    FrmRpt1.ShowDialog()
                    FrmRpt1 = Nothing

                End If

                Exit Sub
            Case 8
                subＣＳＶ書出処理()

                Exit Sub
            Case 10             ' 読込処理
                ' A failed read resets the screen; on success F1, F12 and, when errors exist, F5
                ' to F8 are enabled, while F3, F9, F10, F11 and the shifted keys are turned off.
                If Not FncCSV読込処理() Then

                    sub画面初期化()

                Else
                    lblOK_Co.Text = Format(gintOK_Co, "#0")
                    lblNG_Co.Text = Format(gintNG_Co, "#0")

                    Fkey(1) = True
                    Fkey(3) = False

                    If gintNG_Co = 0 Then
                        Fkey(5) = False
                        Fkey(6) = False
                        Fkey(7) = False
                        Fkey(8) = False
                    Else
                        Fkey(5) = True
                        Fkey(6) = True
                        Fkey(7) = True
                        Fkey(8) = True
                    End If
                    Fkey(10) = False
                    Fkey(9) = False
                    Fkey(11) = False
                    Fkey(12) = True
                    Fkey(13) = False
                    Fkey(21) = False
                    Fkey(17) = False
                    subFkey_Function()
                    CntFP.cntsubFP_Focus(12)
                    '
                End If

            Case 12               ' 実行処理
                ' Post-processing runs only when every passing row was written.
                If Fnc実行処理() Then

                    FncCSV後処理()

                End If
                Exit Sub
            Case 13        ' Shift+F1
                ' Suppresses the staff check until the lookup dialog returns.
                mblnChk_Cancel = True
                subHome_Key_Down(0)
                Exit Sub

            Case 17
                ' 設定
                Dim Frm設定 As New FrmIB6201_設定
                Frm設定.ShowDialog()
                Frm設定 = Nothing

                '

                CntFP.cntsubFP_Disp(1)

        End Select

        e = 0

    End Sub

    ' 処理区分のラベル設定
    Private Sub sub処理区分画面設定()

    End Sub

    ' ホームキーの設定処理 
    Private Sub subHome_Key_Down(ByVal intTag As Integer)
        Dim intMaster As Integer
        Dim objMASTER_get As frmMASTER_GET.mfrmMASTER_GET
        ' The master ID comes from the layout entry given by intTag; tag 0 carries 14, which the
        ' result branch below handles as the staff lookup.
        intMaster = gudt項目Data(intTag).intColam

        objMASTER_get = New frmMASTER_GET.mfrmMASTER_GET
        With objMASTER_get
            .mobjCmn = gobjCommDB
            .mcnnMate = gobjCommDB.mcnnMate

            ' Both search ranges are cleared, so the dialog opens without conditions.
            .mblnInCond1_Flag = False
            .mstrInCond1_Name = ""
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0
            .mblnInCond2_Flag = False
            .mstrInCond2_Name = ""
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0
            .mintInMaster = intMaster
            .mintInKaisya = gintIni会社

            mblnChk_Cancel = True

            'Form表示
            Select Case .mintInMaster
                Case Else

            End Select
            ' The height changes only when a range condition is on; with both flags cleared above,
            ' the dialog keeps its own height.
            If .mblnInCond1_Flag Then
                .Height = 500
                If .mblnInCond2_Flag Then
                    .Height = 525
                End If
            Else

            End If
            .ShowDialog()

            ' A chosen staff code is shown with four digits, e.g. 7 as "0007", then checked again
            ' with the password prompt.
            If .mblnOutFlag Then
                If .mintInMaster = 14 Then
                    CntHP.mcntHP_NAME(8) = Format(.mlngOutCD, "0000")
                    mblnChk_Cancel = False
                    subTANTO_Get(True)
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                    subFkey_Function()
                ElseIf .mintInMaster = 25 Then

                End If
            Else
                ' ｷｬﾝｾﾙ
                If intTag = 0 Then
                    ' Cancelling the lookup opened from the staff key restores the saved key
                    ' states.
                    subFkey_Function()
                End If
            End If

        End With
        objMASTER_get = Nothing
    End Sub

    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)

        ' Looks up the code in header field 8 in the staff master; when blnCheck is True and the
        ' member has a non-zero password, the password dialog must match. Any failure opens the
        ' staff lookup again, which can call back into this method, so the nesting repeats until a
        ' valid member is chosen or the lookup is cancelled.
        mblnERR_On = True

        If mblnChk_Cancel = False Then
            Dim lngTanto As Long
            Dim blnBRET As Boolean

            ' The header text is converted implicitly to Long.
            lngTanto = CntHP.mcntHP_NAME(8)
            gobjTanto.mintKAISYA = gintIni会社

            gobjTanto.mlngCD = lngTanto

            blnBRET = gobjTanto.fncTANTO_Check()

            If blnBRET = True Then
                If blnCheck = False Then
                    subTANTO_OK(lngTanto)
                Else
                    ' A password of 0 means no password is asked.
                    If gobjTanto.mintPassWord = 0 Then
                        subTANTO_OK(lngTanto)
                    Else

                        gobjPassWord.ShowDialog()
                        If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
                            subTANTO_OK(lngTanto)
                        Else
                            MsgBox("パスワードが違います。担当者入力できません", Microsoft.VisualBasic.MsgBoxStyle.OkOnly)
                            mblnERR_On = True
                            subHome_Key_Down(0)

                        End If

                    End If
                End If
            Else
                ' Header field 9 shows the not-registered text until another member is accepted.
                CntHP.mcntHP_NAME(9) = "担当者未登録"
                mblnERR_On = True
                subHome_Key_Down(0)
            End If

        End If
        ' The header is redrawn and the cancel flag cleared on every path, so the next call checks
        ' again.
        CntHP.mcntHP_Disp()
        mblnChk_Cancel = False
    End Sub


    Private Sub subTANTO_OK(ByVal lngTANTO As Long)
        ' The code is shown with five digits, e.g. 12 as "00012"; the global staff ID and level
        ' set here are what FormClosed writes back.
        CntHP.mcntHP_NAME(8) = Format(lngTANTO, "00000")
        CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name
        glngIni担当者 = lngTANTO
        gintIni担当Level = gobjTanto.mintLevel

        mblnERR_On = False

    End Sub

#End Region

#Region " フォームの終了処理 (フォーム MDI) "

    Private Sub mFrmIB6201_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ''初期設定のモードに応じて（管理者用モード以外）終了時の追跡情報の書換え　
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast = gstrIniCSV_READ_PATHLast

        '共通部　終了処理  プログラム終了時に実行
        gobjCommDB.psb共通終了()

        'データベースクローズ
        If mblnDBOpen = True Then			        '20081024追加
            ' Closed only when Load opened it.
            gobjCommDB.mcnnMate.Close()
        End If

        ' Objects set to Nothing here cannot be used by any handler that runs afterwards.
        gobjCommDB = Nothing
        gobjTenpo = Nothing        '2009/12 ｵﾗｸﾙ10g対応
        gobjTanto = Nothing        '2009/12 ｵﾗｸﾙ10g対応
        gobjSystm = Nothing        '2009/12 ｵﾗｸﾙ10g対応
        gobjSyohn = Nothing        '2009/12 ｵﾗｸﾙ10g対応
        gobjSIIRE = Nothing        '2010/06 ｵﾗｸﾙ10g対応
        gobjMAKER = Nothing        '2010/06 ｵﾗｸﾙ10g対応
        gobjPassWord = Nothing        '2009/12 ｵﾗｸﾙ10g対応
        gobjJan = Nothing             '2010/06 ｵﾗｸﾙ10g対応


    End Sub

#End Region

#Region "ＣＳＶ書出処理"

    Private Sub subＣＳＶ書出処理()
        Dim intMsgstatus As Integer

        ' Exports the failed rows of gdtbDATA to a CSV chosen in the common save dialog: a title
        ' line, a column-name line, then one line per failed row. Status 0 from the dialog writes
        ' the file; 1, 2 and any other status only show messages 21, 22 and 20.
        With gobjCommDB
            If .FncGET_MSG(26, 26) Then
                CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        CntFP.cntsubFP_Disp(5)

        ' Title and file name use the header title with full- and half-width spaces removed.
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "エラーＣＳＶ書出し"

        ' 現在のパスをデフォルト設定にしないと、すぐ前の状態を引き継いで開いてしまう。
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        ' e.g. a header title of "商品 取込" gives 商品取込エラー_IB6201.csv.
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "エラー_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        'ファイル選択処理
        gobjCommDB.pfcCSV_Write_Main()

        'メッセージビットのみを返すパターン
        intMsgstatus = gobjCommDB.mintCSV_Write_Status

        'ＣＳＶタイトル書き出し　(ヘッダー)
        'ＣＳＶ内容書き出し　(データ)

        If intMsgstatus = 0 Then

            If fncCSV_Write_Head() Then

                If fncCSV_Write_Item() Then

                    With gobjCommDB
                        If .FncGET_MSG(27, 27) Then
                            CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    CntFP.cntsubFP_Disp(5)

                    ' The folder is remembered only after both header and rows were written.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If

        ElseIf intMsgstatus = 1 Then
            With gobjCommDB
                If .FncGET_MSG(21, 21) Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP.cntsubFP_Disp(5)

        ElseIf intMsgstatus = 2 Then
            With gobjCommDB
                If .FncGET_MSG(22, 22) Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP.cntsubFP_Disp(5)

        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP.cntsubFP_Disp(5)

        End If

    End Sub
#Region "ＣＳＶファイル書込み"
    Private Function fncCSV_Write_Head() As Boolean
        Dim strData As String

        Dim blnRet As Boolean

        ' Title text plus エラーリスト(IB6201) and a CRLF; this is the only write in the export that
        ' passes False as the second argument.
        strData = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "エラーリスト(" & gstrPGMID & ")" & vbCrLf

        ' ヘッダー書き込み
        blnRet = gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strData)

        ' The column-name line is written only after the title line; a failed title write shows
        ' message 20.
        If blnRet Then
            blnRet = fncCSV_Write_Title()
            If blnRet Then
                Return True

            Else

                Return False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            Return False
        End If

    End Function

    Private Function fncCSV_Write_Title() As Boolean
        Dim strData As String
        Dim blnRet As Boolean

        ' Names in the same order as the data lines: fields 1, 5 and 6 of report header A (line,
        ' error item and error text by default), then fields 1 to 19 of header B, one per raw
        ' value. Every name is followed by a comma, so the line ends with one.
        strData = ""
        With gudt帳票ヘッダー項目Data(1)
            strData = strData & .mstrHeaderNm1 & ","
            strData = strData & .mstrHeaderNm5 & ","
            strData = strData & .mstrHeaderNm6 & ","

        End With

        With gudt帳票ヘッダー項目Data(2)
            strData = strData & .mstrHeaderNm1 & ","
            strData = strData & .mstrHeaderNm2 & ","
            strData = strData & .mstrHeaderNm3 & ","
            strData = strData & .mstrHeaderNm4 & ","
            strData = strData & .mstrHeaderNm5 & ","
            strData = strData & .mstrHeaderNm6 & ","
            strData = strData & .mstrHeaderNm7 & ","
            strData = strData & .mstrHeaderNm8 & ","
            strData = strData & .mstrHeaderNm9 & ","
            strData = strData & .mstrHeaderNm10 & ","
            strData = strData & .mstrHeaderNm11 & ","
            strData = strData & .mstrHeaderNm12 & ","
            strData = strData & .mstrHeaderNm13 & ","
            strData = strData & .mstrHeaderNm14 & ","
            strData = strData & .mstrHeaderNm15 & ","
            strData = strData & .mstrHeaderNm16 & ","
            strData = strData & .mstrHeaderNm17 & ","
            strData = strData & .mstrHeaderNm18 & ","
            strData = strData & .mstrHeaderNm19 & ","
        End With

        blnRet = gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData)

        If blnRet Then

            Return True

        Else

            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            Return False
        End If


    End Function

    Private Function fncCSV_Write_Item() As Boolean
        ' 明細書き込み
        Dim intI As Integer
        Dim blnRet As Boolean
        Dim NewRow As DataRow
        Dim strData As String

        ' Writes one line per row whose ERR is not "O": line number, item name, the text for the
        ' error code, then the 19 raw values, each followed by a comma. A failed write leaves
        ' through CULC_END, so the function returns False; otherwise it returns True.
        intI = 0

        '
        CntFP.mcntFPintPbar(0) = gdtbDATA.Rows.Count
        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)

        blnRet = True


        For intI = 0 To gdtbDATA.Rows.Count - 1
            NewRow = gdtbDATA.Rows(intI)

            strData = ""
            If CStr(NewRow("ERR")) = "O" Then
                GoTo NEX_I
            End If

            strData = strData & Format(NewRow("LINE"), "#0") & ","
            strData = strData & CStr(NewRow("ERRNAME")) & ","

            Select Case CStr(NewRow("ERR"))
                Case "X"
                    strData = strData & "項目数が足りません。,"
                Case "U"
                    strData = strData & "データーがありません。,"
                Case "N"
                    strData = strData & "数字ではありません。,"
                Case "Z"
                    strData = strData & "０です。,"
                Case "B"
                    strData = strData & "長さが大きすぎます。,"
                Case "S"
                    strData = strData & "商品マスターエラー。,"
                Case "L"
                    strData = strData & "ラベルデータエラー。,"
                Case "M"
                    strData = strData & "マスターにありません。,"
                Case "D"
                    strData = strData & "日付エラーです。,"
            End Select
            strData = strData & CStr(NewRow("zTENPO")) & ","

            strData = strData & CStr(NewRow("zJAN")) & ","
            strData = strData & CStr(NewRow("zSYOHN")) & ","
            strData = strData & CStr(NewRow("zIBDBNRI")) & ","
            strData = strData & CStr(NewRow("zIBBUNRI")) & ","

            strData = strData & CStr(NewRow("zDBNRI")) & ","
            strData = strData & CStr(NewRow("zBUNRI")) & ","
            strData = strData & CStr(NewRow("zSIIRE")) & ","

            strData = strData & CStr(NewRow("zMAKER")) & ","
            strData = strData & CStr(NewRow("zTAX")) & ","
            strData = strData & CStr(NewRow("zDATE1")) & ","
            strData = strData & CStr(NewRow("zTIME1")) & ","
            strData = strData & CStr(NewRow("zNM")) & ","
            strData = strData & CStr(NewRow("zNM1")) & ","
            strData = strData & CStr(NewRow("zUKIN")) & ","
            strData = strData & CStr(NewRow("zDKIN")) & ","
            strData = strData & CStr(NewRow("zUKINS")) & ","
            strData = strData & CStr(NewRow("zDKINS")) & ","
            strData = strData & CStr(NewRow("zTANTO")) & ","


            If Not FncCSV_Write(strData) Then
                blnRet = False
                GoTo CULC_END
            End If

            CntFP.mcntFPintPbar(1) = intI + 1
            CntFP.cntsubFP_Disp(6)

NEX_I:
        Next

        Return blnRet


CULC_END:


    End Function

    Private Function FncCSV_Write(ByVal strData As String) As Boolean
        Dim blnRet As Boolean

        blnRet = True

        ' Writes one line through the common writer with the True flag; a failure shows message 20
        ' and returns False.
        blnRet = gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData)

        If blnRet Then

        Else

            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            Return False
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' Splits the input file into the OK and error files by the result of each row, then deletes
    ''' the input when every line was written. It is called only after every write succeeded.
    ''' </summary>
    Private Function FncCSV後処理() As Boolean
        Dim fsInfo As FileInfo
        Dim strData As String
        Dim intI As Integer
        Dim blnNext As Boolean

        Dim Sr_READ As StreamReader

        Dim aryKey(0) As Object

        Dim NewRow As DataRow
        CntFP.mcntFPstrMsg = "ＣＳＶファイル後処理中です。"

        CntFP.cntsubFP_Disp(5)

        ' The held streams are closed first, because they were opened without sharing and would
        ' block the reader below and the writes to the result files.
        If gblnRead_File_Lock Then
            Fs_READ.Close()
            gblnRead_File_Lock = False
        End If


        If gblnOK_File_Lock Then
            Fs_OK.Close()
            gblnOK_File_Lock = False
        End If

        If gblnNG_File_Lock Then
            Fs_NG.Close()
            gblnNG_File_Lock = False
        End If

        ' The input is read with the system default encoding, as in the read step.
        Sr_READ = New StreamReader(gstrReadFile, Encoding.Default)
        blnNext = True

        ' intI counts file lines from 0, so the header looks up key 0, which no row has because
        ' LINE starts at 1, and is skipped; data line n matches row n.
        intI = -1
        Do While Sr_READ.Peek <> -1
            intI = intI + 1

            strData = Sr_READ.ReadLine

            aryKey(0) = intI
            '
            NewRow = gdtbDATA.Rows.Find(aryKey)
            If NewRow Is Nothing Then
            Else

                If CStr(NewRow("ERR")) = "O" Then
                    ' e.g. an OK line becomes 正常更新, the yyyyMMdd date, the HHmmss time, then the
                    ' original line.
                    strData = "正常更新," & CInt(NewRow("UPDATE")) & "," & CInt(NewRow("UPTIME")) & "," & strData

                    gobjCommDB.mstrCSV_Write_File_Name = gstrOKFile

                    ' And does not short-circuit, so every line is still written after a failure,
                    ' and blnNext stays False from the first failed write on.
                    blnNext = gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) And blnNext

                Else
                    ' Rows that passed the read but failed the write carry code S and item 商品MF
                    ' here.
                    strData = "エラー," & CStr(NewRow("ERRNAME")) & "," & CStr(NewRow("ERR")) & "," & strData

                    gobjCommDB.mstrCSV_Write_File_Name = gstrNGFile

                    blnNext = gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) And blnNext
                End If
            End If

        Loop
        Sr_READ.Close()
        fsInfo = New FileInfo(gstrReadFile)
        ' The input is deleted only when every line has been copied out to the result files; a
        ' line that could not be written keeps it.
        If blnNext Then fsInfo.Delete()
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        ' Execute stays off afterwards, so the rows are not written twice.
        Fkey(12) = False
        subFkey_Function()

        Return blnNext
    End Function

#End Region

#End Region

#Region "ＣＳＶファイル読込処理"

    Private Function FncCSV読込処理() As Boolean
        Dim blnNext As Boolean

        ' Checks that the input exists and that it and any existing OK or error file can be opened
        ' exclusively, counts the data lines, then reads. The first problem returns False with a
        ' message box, or a log entry when unattended.
        blnNext = True

        ' The lock flags are reset first, so the failure path below closes only streams opened in
        ' this call.
        gblnRead_File_Lock = False

        gblnOK_File_Lock = False
        gblnNG_File_Lock = False
        If File.Exists(gstrReadFile) Then
            Try
                ' File.Open with an access but no share argument opens without sharing, so this
                ' fails when another process has the file open and doubles as an in-use test.
                Fs_READ = File.Open(gstrReadFile, FileMode.Open, FileAccess.ReadWrite)
                Fs_READ.Close()

                Dim intI As Integer
                Dim strdata As String
                Dim Sr_READ As StreamReader

                Sr_READ = New StreamReader(gstrReadFile, Encoding.Default)

                ' intI ends at the number of lines minus one, i.e. the data lines without the
                ' header; a header plus 250 lines shows 250.
                intI = -1
                Do While Sr_READ.Peek <> -1
                    intI = intI + 1
                    strdata = Sr_READ.ReadLine

                Loop
                Sr_READ.Close()

                ' Re-opened and held so no other process can change the input before
                ' post-processing.
                Fs_READ = File.Open(gstrReadFile, FileMode.Open, FileAccess.ReadWrite)
                gblnRead_File_Lock = True
                lblRead_Co.Text = Format(intI, "#,##0")

            Catch ex As Exception
                If gblnAutoRun = False Then
                    MsgBox("読込ファイルは使用中です。")
                Else
                    gobjCommDB.psbログ出力("読込ファイルは使用中です。")
                End If

                blnNext = False
            End Try
        Else
            If gblnAutoRun = False Then
                MsgBox("読込対象はありませんでした。")
            Else
                gobjCommDB.psbログ出力("読込対象はありませんでした。")
            End If

            blnNext = False

        End If

        If blnNext Then
            ' A missing OK or error file is not an error; an existing one is held open like the
            ' input.
            If File.Exists(gstrOKFile) Then
                Try
                    Fs_OK = File.Open(gstrOKFile, FileMode.Open, FileAccess.ReadWrite)

                    gblnOK_File_Lock = True

                Catch ex As Exception
                    If gblnAutoRun = False Then
                        MsgBox("正常読込ファイルは使用中です。")
                    Else
                        gobjCommDB.psbログ出力("正常読込ファイルは使用中です。")
                    End If

                    blnNext = False
                End Try
            End If

        End If

        If blnNext Then
            If File.Exists(gstrNGFile) Then
                Try
                    Fs_NG = File.Open(gstrNGFile, FileMode.Open, FileAccess.ReadWrite)

                    gblnNG_File_Lock = True

                Catch ex As Exception
                    If gblnAutoRun = False Then
                        MsgBox("エラーファイルは使用中です。")
                    Else
                        gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "エラーファイルは使用中です。")
                    End If

                    blnNext = False
                End Try
            End If

        End If

        ' A failed check releases the files it locked, or the next read would find them in use by
        ' this program.
        If Not blnNext Then
            If gblnRead_File_Lock Then Fs_READ.Close()
            If gblnOK_File_Lock Then Fs_OK.Close()
        End If

        If blnNext Then
            ' The lock on the input is released only while FncCSV読込処理_Go reads it, then taken
            ' again.
            Fs_READ.Close()

            blnNext = FncCSV読込処理_Go()

            Fs_READ = File.Open(gstrReadFile, FileMode.Open, FileAccess.ReadWrite)

        End If

        Return blnNext

    End Function

    Private Function FncCSV読込処理_Go() As Boolean
        Dim strdata As String
        Dim intI As Integer
        Dim blnNext As Boolean

        Dim Sr_READ As StreamReader

        ' Resets both counters, gintLine and gdtbDATA, then checks each line after the header;
        ' each line adds one row whether it passes or not.
        blnNext = True

        ' Read with the system default encoding, while lengths are measured in Shift_JIS.
        Sr_READ = New StreamReader(gstrReadFile, Encoding.Default)

        gintOK_Co = 0
        gintNG_Co = 0

        gintLine = 0

        intI = -1

        gdtbDATA.Clear()

        CntFP.mcntFPstrMsg = "ＣＳＶデータ読み込み中です。"
        CntFP.cntsubFP_Disp(5)


        ' The bar's maximum is the count FncCSV読込処理 showed, so that count must be set first.
        CntFP.mcntFPintPbar(0) = CInt(lblRead_Co.Text.Trim)
        CntFP.mcntFPintPbar(1) = 0

        CntFP.cntsubFP_Disp(6)

        Do While Sr_READ.Peek <> -1

            strdata = Sr_READ.ReadLine()

            ' Quotes are removed before splitting, so quoted fields are taken without them; a
            ' comma inside quotes still separates fields.
            strdata = Replace(strdata, """", "")

            intI = intI + 1
            If intI > 0 Then  '先頭行は項目名なので最初の行をスキップ
                '
                If Not FncCSV_Data_処理(strdata) Then
                    gintNG_Co = gintNG_Co + 1
                Else
                    gintOK_Co = gintOK_Co + 1
                End If

                ' The counts on screen refresh every 100 lines; final totals are set after the
                ' loop.
                If intI Mod 100 = 0 Then

                    lblOK_Co.Text = Format(gintOK_Co, "#,##0")
                    lblNG_Co.Text = Format(gintNG_Co, "#,##0")
                    lblOK_Co.Refresh()
                    lblNG_Co.Refresh()
                End If

            End If

            CntFP.mcntFPintPbar(1) = intI

            CntFP.cntsubFP_Disp(6)


        Loop
        Sr_READ.Close()

        lblOK_Co.Text = Format(gintOK_Co, "#,##0")
        lblNG_Co.Text = Format(gintNG_Co, "#,##0")

        CntFP.mcntFPstrMsg = "ＣＳＶデータ読み込み終了しました。"
        CntFP.cntsubFP_Disp(5)

        gobjCommDB.psbログ出力("正常データ " & Format(gintOK_Co, "#0") & " 件ありました。")
        gobjCommDB.psbログ出力("異常データ " & Format(gintNG_Co, "#0") & " 件ありました。")

        Return blnNext
    End Function


    Private Function FncCSV_Data_処理(ByVal strData As String) As Boolean
        Dim blnNext As Boolean
        Dim intI As Integer
        Dim intZ As Integer

        Dim NewRow As DataRow
        Dim aryData() As String

        ' Builds one gdtbDATA row from a data line. It copies the raw text of each used field to
        ' its z column, then checks and converts the fields in column order. It stops at the first
        ' failure, leaving that failure's code in ERR, and returns True only when every field
        ' passed.
        blnNext = True
        gintLine = gintLine + 1

        NewRow = gdtbDATA.NewRow

        aryData = Split(strData, ",")

        NewRow("LINE") = gintLine

        ' With the default layout the highest col is 17, so a line of 16 fields is rejected with X
        ' and 全体.
        If aryData.Length < gintMax_colam Then
            NewRow("ERR") = "X"
            NewRow("ERRNAME") = "全体"
            blnNext = False
            GoTo CULC_END
        End If

        ' For each position, the first used item whose col equals the position gets the text; item
        ' intZ is layout entry intZ + 1, so 1 is the store and 19 the sender staff. intZ 20 maps
        ' to entry 21, which is never filled and never matches, and a position no item claims is
        ' ignored.
        For intI = 0 To gintMax_colam - 1
            For intZ = 1 To 20
                If gudt項目Data(intZ + 1).intFlag = 1 Then

                    If gudt項目Data(intZ + 1).intColam = intI + 1 Then
                        Select Case intZ
                            Case 1
                                NewRow("zTENPO") = aryData(intI)

                            Case 2
                                NewRow("zJAN") = aryData(intI)

                            Case 3
                                NewRow("zSYOHN") = aryData(intI)

                            Case 4
                                NewRow("zIBDBNRI") = aryData(intI)

                            Case 5
                                NewRow("zIBBUNRI") = aryData(intI)

                            Case 6
                                NewRow("zDBNRI") = aryData(intI)

                            Case 7
                                NewRow("zBUNRI") = aryData(intI)

                            Case 8
                                NewRow("zSIIRE") = aryData(intI)

                            Case 9
                                NewRow("zMAKER") = aryData(intI)

                            Case 10
                                NewRow("zTAX") = aryData(intI)

                            Case 11
                                NewRow("zDATE1") = aryData(intI)

                            Case 12
                                NewRow("zTIME1") = aryData(intI)

                            Case 13
                                NewRow("zNM") = aryData(intI)

                            Case 14
                                NewRow("zNM1") = aryData(intI)

                            Case 15
                                NewRow("zUKIN") = aryData(intI)

                            Case 16
                                NewRow("zDKIN") = aryData(intI)

                            Case 17
                                NewRow("zUKINS") = aryData(intI)

                            Case 18
                                NewRow("zDKINS") = aryData(intI)

                            Case 19
                                NewRow("zTANTO") = aryData(intI)

                        End Select
                        Exit For
                    End If
                End If
            Next
        Next

        ' Second pass in the same order; the first failing field ends the row, so later typed
        ' columns keep their defaults.
        For intI = 0 To gintMax_colam - 1
            For intZ = 1 To 20
                If gudt項目Data(intZ + 1).intFlag = 1 Then
                    If gudt項目Data(intZ + 1).intColam = intI + 1 Then
                        blnNext = FncCSV_Data_Check_Main(gintLine, aryData(intI), NewRow, intZ)
                        If blnNext = False Then
                            GoTo CULC_END
                        End If
                        Exit For
                    End If
                End If
            Next
        Next

CULC_END:

        ' SYOHNUP stores the product object's check result for the store and JAN; FncSYOHN_Write
        ' takes the update path when it is True and the insert path otherwise.
        If blnNext Then


            With gobjSyohn

                .mintKaisya = gintIni会社
                .mintTenpo = NewRow("TENPO")
                .mlngCd = NewRow("JAN")

                NewRow("SYOHNUP") = .fncSyohn_Check()

            End With


            ' When layout entry 18 (上代税) is not read from the file, UKINS is computed from UKIN by
            ' FncTaxSyori with blnIN True, using the TAXNO and URITAX of the BUMON record for
            ' BUNRI; if that record is missing, UKINS keeps its default 0.
            If gudt項目Data(18).intFlag = 0 Then

                With gobjBUMON
                    .sub部門_Clear_All()


                    .mudtBUMON(0).mintKAISYA = gintIni会社
                    .mudtBUMON(0).mintCD = NewRow("BUNRI")

                    If .fnc部門_get() Then
                        mintTaxNo = .mudtBUMON(0).mintTAXNO
                        mintTaxKubn = .mudtBUMON(0).mintURITAX
                        NewRow("UKINS") = FncTaxSyori(Format(Now(), "yyyyMMdd"), mintTaxNo, mintTaxKubn, mintHasu, True, NewRow("UKIN"))
                    End If
                End With

            End If
            ' The same applies to entry 19 (下代税): DKINS is computed from DKIN, also with the
            ' record's URITAX.
            If gudt項目Data(19).intFlag = 0 Then
                With gobjBUMON
                    .sub部門_Clear_All()


                    .mudtBUMON(0).mintKAISYA = gintIni会社
                    .mudtBUMON(0).mintCD = NewRow("BUNRI")

                    If .fnc部門_get() Then
                        mintTaxNo = .mudtBUMON(0).mintTAXNO
                        mintTaxKubn = .mudtBUMON(0).mintURITAX
                        NewRow("DKINS") = FncTaxSyori(Format(Now(), "yyyyMMdd"), mintTaxNo, mintTaxKubn, mintHasu, True, NewRow("DKIN"))
                    End If
                End With


            End If

        End If

        ' Rows are added on failure too, so the error outputs and post-processing find every line
        ' by its number.
        gdtbDATA.Rows.Add(NewRow)

        Return blnNext
    End Function

    Private Function FncCSV_Data_Check_Main(ByVal intLine As Integer, ByVal strData As String, ByRef NewRow As DataRow, ByVal intI As Integer) As Boolean

        Dim blnNext As Boolean
        Dim strColam As String

        Dim intByte As Integer
        Dim intCheck As Integer
        Dim intNULL As Integer
        Dim intNumeric As Integer
        Dim intZERO As Integer

        ' Checks one field against layout entry intI + 1 and, when it passes, stores the converted
        ' value in the typed column; on failure it sets ERR and ERRNAME and returns False. The
        ' order is empty test, numeric, zero, length, then master or date lookup.
        blnNext = True


        strColam = gudt項目Data(intI + 1).strName.Trim

        intNumeric = gudt項目Data(intI + 1).intNumeric

        intZERO = gudt項目Data(intI + 1).intZero
        intByte = gudt項目Data(intI + 1).intByte
        intCheck = gudt項目Data(intI + 1).intCheck
        intNULL = gudt項目Data(intI + 1).intNULL

        ' In VB, = Nothing is also True for an empty string, so an empty field lands here. With
        ' Null 0 it becomes " " for text or "0" for numbers and skips the format checks; with Null
        ' 1 it fails with U.
        If strData = Nothing Then
            If intNULL = 0 Then
                If intNumeric = 0 Then
                    strData = " "
                Else
                    strData = "0"
                End If
            Else
                NewRow("ERR") = "U"
                NewRow("ERRNAME") = strColam
                blnNext = False
            End If
            GoTo CHACK_OK
        End If


        ' e.g. with the default store entry (Num 1, Zero 1, Byte 5), "ABC" fails with N, "0" with
        ' Z and "123456" with B, while "123" goes on to the master check.
        If FncNumeric_check(strData, intNumeric) Then
            If FncZero_check(strData, intZERO, intNumeric) Then
                If Not FncByte_check(strData, intByte, intNumeric) Then
                    NewRow("ERR") = "B"
                    NewRow("ERRNAME") = strColam
                    blnNext = False
                End If
            Else
                NewRow("ERR") = "Z"
                NewRow("ERRNAME") = strColam
                blnNext = False
            End If
        Else
            NewRow("ERR") = "N"
            NewRow("ERRNAME") = strColam
            blnNext = False
        End If
CHACK_OK:

        If blnNext Then
            ' Lookups run only when Check is 1, for items 1 (TENPO), 7 (BUNRI, against the BUMON
            ' table), 8 (SIIRE), 9 (MAKER) and 11 (DATE1); the text is converted to Integer for
            ' each call.
            If intCheck = 1 Then
                Select Case intI
                    Case 1
                        If FncTenpo_Check(strData) Then
                        Else
                            NewRow("ERR") = "M"
                            NewRow("ERRNAME") = strColam
                            blnNext = False
                        End If
                    Case 7
                        If FncBUMON_Check(strData) Then
                        Else
                            NewRow("ERR") = "M"
                            NewRow("ERRNAME") = strColam
                            blnNext = False
                        End If
                    Case 8
                        If FncSIIRE_Check(strData) Then
                        Else
                            NewRow("ERR") = "M"
                            NewRow("ERRNAME") = strColam
                            blnNext = False
                        End If
                    Case 9
                        If FncMAKER_Check(strData) Then
                        Else
                            NewRow("ERR") = "M"
                            NewRow("ERRNAME") = strColam
                            blnNext = False
                        End If
                    Case 11
                        If FncDate_Check(strData) Then
                        Else
                            NewRow("ERR") = "D"
                            NewRow("ERRNAME") = strColam
                            blnNext = False
                        End If
                End Select

            End If
        End If

        ' Text columns take the field as it is, numeric ones are converted with CDec or CInt, and
        ' the rest rely on the column type's conversion.
        If blnNext Then

            Select Case intI
                Case 1
                    NewRow("TENPO") = CDec(strData)
                Case 2
                    NewRow("JAN") = CDec(strData)
                Case 3
                    NewRow("SYOHN") = strData

                Case 4
                    NewRow("IBDBNRI") = strData

                Case 5
                    NewRow("IBBUNRI") = strData

                Case 6
                    NewRow("DBNRI") = strData

                Case 7
                    NewRow("BUNRI") = CDec(strData)

                Case 8
                    NewRow("SIIRE") = CDec(strData)

                Case 9
                    NewRow("MAKER") = CInt(strData)

                Case 10
                    NewRow("TAX") = strData

                Case 11
                    NewRow("DATE1") = CInt(strData)

                Case 12
                    NewRow("TIME1") = CInt(strData)

                Case 13
                    NewRow("NM") = strData

                Case 14
                    NewRow("NM1") = strData

                Case 15
                    NewRow("UKIN") = strData

                Case 16
                    NewRow("DKIN") = strData

                Case 17
                    NewRow("UKINS") = strData

                Case 18
                    NewRow("DKINS") = strData

                Case 19
                    NewRow("TANTO") = strData

            End Select
        End If

        Return blnNext
    End Function
    Private Function FncNumeric_check(ByVal strData As String, ByVal intNumeric As Integer) As Boolean

        ' Only items with Num 1 are tested, using IsNumeric; any text passes for others.
        FncNumeric_check = True    ' OK


        If intNumeric = 1 Then
            If IsNumeric(strData) Then
            Else
                FncNumeric_check = False
            End If

        End If

    End Function

    Private Function FncZero_check(ByVal strData As String, ByVal intZero As Integer, ByVal intNumeric As Integer) As Boolean

        ' Zero is rejected only when both Num and Zero are 1; CLng rounds first, so "0.4" also
        ' counts as 0.
        FncZero_check = True    ' OK


        If intNumeric = 1 Then
            If intZero = 1 Then

                If CLng(strData) = 0 Then
                    FncZero_check = False
                End If
            End If
        End If

    End Function

    Private Function FncByte_check(ByVal strData As String, ByVal intByte As Integer, ByVal intnumeric As Integer) As Boolean

        Dim lngCheck As Long
        Dim intLen As Integer

        ' Text is limited to intByte Shift_JIS bytes, so Byte 4 allows "ＡＢ" but not "ＡＢＣ"; a
        ' number may not exceed 10^intByte − 1, so Byte 13 allows up to 9999999999999.
        FncByte_check = True    ' OK

        If intnumeric = 0 Then
            intLen = Shift_JIS.GetByteCount(strData)

            If intLen > intByte Then
                FncByte_check = False
            End If

        Else

            lngCheck = Math.Pow(10, intByte) - 1

            If CLng(strData) > lngCheck Then
                FncByte_check = False
            End If

        End If

    End Function

    Private Function FncTaxSyori(ByVal intDate As Integer, ByVal intTaxNo As Integer, ByVal intTaxKubn As Integer, ByVal intHasu As Integer, ByVal blnIN As Boolean, ByVal decSouData As Decimal) As Decimal
        Dim decRitu As Decimal

        ' Returns decSouData unchanged when the tax kind is 2 or no tax record exists; otherwise
        ' it passes the amount to the common tax object with the rate chosen by date and returns
        ' the result.
        FncTaxSyori = decSouData
        If intTaxKubn <> 2 Then
            With gobjTaxmf

                .mintKAISYA = gintIni会社
                .mintCD = intTaxNo

                If .fncTAXMF_Check() Then


                    ' Rate 1 applies when ZDATE is 0 or later than intDate, rate 2 from ZDATE on;
                    ' both are yyyyMMdd numbers.
                    If .mintZDATE = 0 Or .mintZDATE > (intDate) Then
                        decRitu = .mdecRITU1

                    Else
                        decRitu = .mdecRITU2

                    End If

                    ' blnIN True fills the out-data field, calls subTAXIN and returns the in-data;
                    ' False does the reverse with subTAXOut. Both use 0 digits.
                    If blnIN Then


                        '''引数入れて
                        With gobj共通TAX
                            .mdecTAXOutData = decSouData
                            .mintInType = intHasu
                            .mintInKeta = 0
                            .mintTAX = decRitu

                            Call .subTAXIN()
                        End With


                        FncTaxSyori = gobj共通TAX.mdecTAXInData
                    Else
                        With gobj共通TAX
                            .mdecTAXInData = decSouData
                            .mintInType = intHasu
                            .mintInKeta = 0
                            .mintTAX = decRitu

                            Call .subTAXOut()
                        End With
                        FncTaxSyori = gobj共通TAX.mdecTAXOutData

                    End If


                End If
            End With
        End If

    End Function

#End Region

#Region "帳票ヘッダー設定処理"

    Private Sub subXml_画面定義_Read()

        ' Loads the layout XML, or writes the default file when it is absent, then parses it into
        ' the layout arrays.
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If File.Exists(mstrXml画面定義_File) Then
            Dim Sr_READ As StreamReader
            Sr_READ = New StreamReader(mstrXml画面定義_File, Shift_JIS)

            ' Parsing runs inside the Try, so a malformed layout value also shows message 90 and
            ' closes the form.
            Try
                '*** XMLからクラスへデシリアライズ ***'
                mXml画面定義 = serializer.Deserialize(Sr_READ)
                Sr_READ.Close()

                'Xml読込出来たか？

                subXml_to_項目Data()

            Catch ex As Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                Sr_READ.Close()
                Me.Close()

            End Try

        Else
            'Xmlファイルが無い場合

            'Xmlファイルの作成 
            Call subXML_NoFile()

            'Xml読込成功

            subXml_to_項目Data()

        End If

    End Sub
    Private Sub subXML_NoFile()
        Dim Sw_Write As StreamWriter

        'Root クラスの作成、値の設定
        With mXml画面定義

            'デフォルトの項目設定値

            .Xml名称 = "Dummy" & ",              商品CSV取込処理" & "," & "Flag" & "," & "col" & "," & "Check" & "," & "Num" & "," & "Zero" & "," & "Byte" & "," & "Null" & ","
            ' Each item string holds Dummy, name, Flag, col, Check, Num, Zero, Byte and Null plus
            ' a trailing comma; names are padded with spaces for alignment and trimmed when
            ' parsed.
            .xmlTITLE = "Dummy" & ",             商品CSV取込処理" & "," & "0001" & "," & "001" & "," & "00000" & "," & "001" & "," & "0001" & "," & "0007" & "," & "0000" & ","
            ' e.g. the store reads Flag 1, col 1, Check 1, Num 1, Zero 1, Byte 5, Null 1: taken
            ' from column 1, required, numeric, non-zero, up to five digits and present in the
            ' store table.
            .xml店舗 = "Dummy" & ",                     店舗ｺｰﾄﾞ" & "," & "0001" & "," & "001" & "," & "00001" & "," & "001" & "," & "0001" & "," & "0005" & "," & "0001" & ","
            .xmlＪＡＮ = "Dummy" & ",                    JANｺｰﾄﾞ" & "," & "0001" & "," & "002" & "," & "00000" & "," & "001" & "," & "0001" & "," & "0013" & "," & "0001" & ","
            .Xml商品 = "Dummy" & ",                     商品ｺｰﾄﾞ" & "," & "0001" & "," & "003" & "," & "00000" & "," & "000" & "," & "0001" & "," & "0010" & "," & "0000" & ","
            .XmlＩ大分類 = "Dummy" & ",     　    IBIC大分類ｺｰﾄﾞ" & "," & "0001" & "," & "004" & "," & "00000" & "," & "000" & "," & "0000" & "," & "0004" & "," & "0001" & ","
            .XmlＩ中分類 = "Dummy" & ",     　    IBIC中分類ｺｰﾄﾞ" & "," & "0001" & "," & "005" & "," & "00000" & "," & "000" & "," & "0000" & "," & "0004" & "," & "0001" & ","
            .Xml大分類 = "Dummy" & ",     　        店大分類ｺｰﾄﾞ" & "," & "0001" & "," & "006" & "," & "00000" & "," & "000" & "," & "0000" & "," & "0004" & "," & "0001" & ","
            .Xml中分類 = "Dummy" & ",     　        店中分類ｺｰﾄﾞ" & "," & "0001" & "," & "007" & "," & "00001" & "," & "001" & "," & "0000" & "," & "0004" & "," & "0001" & ","
            .Xml仕入先 = "Dummy" & ",     　          仕入先ｺｰﾄﾞ" & "," & "0001" & "," & "008" & "," & "00001" & "," & "001" & "," & "0001" & "," & "0010" & "," & "0001" & ","
            .Xmlメーカー = "Dummy" & ",     　      メーカーｺｰﾄﾞ" & "," & "0001" & "," & "009" & "," & "00001" & "," & "001" & "," & "0001" & "," & "0007" & "," & "0001" & ","

            .Xml税区分 = "Dummy" & ",     　              税区分" & "," & "0001" & "," & "010" & "," & "00000" & "," & "001" & "," & "0000" & "," & "0001" & "," & "0001" & ","
            .Xml日付 = "Dummy" & ",     　            　    日付" & "," & "0001" & "," & "011" & "," & "00001" & "," & "001" & "," & "0000" & "," & "0008" & "," & "0001" & ","
            .Xml時刻 = "Dummy" & ",     　                  時刻" & "," & "0001" & "," & "012" & "," & "00000" & "," & "001" & "," & "0000" & "," & "0008" & "," & "0001" & ","
            .Xml商品名 = "Dummy" & ",     　              商品名" & "," & "0001" & "," & "013" & "," & "00000" & "," & "000" & "," & "0000" & "," & "0050" & "," & "0001" & ","
            .Xml商品略称 = "Dummy" & ",     　          商品略称" & "," & "0001" & "," & "014" & "," & "00000" & "," & "000" & "," & "0000" & "," & "0020" & "," & "0001" & ","

            .Xml上代 = "Dummy" & ",     　          　　　　上代" & "," & "0001" & "," & "015" & "," & "00000" & "," & "001" & "," & "0000" & "," & "0008" & "," & "0001" & ","
            .Xml下代 = "Dummy" & ",     　                  下代" & "," & "0001" & "," & "016" & "," & "00000" & "," & "001" & "," & "0000" & "," & "0008" & "," & "0001" & ","
            ' Flag 0 keeps both tax amounts out of the file, so they are computed while reading.
            .Xml上代税 = "Dummy" & ",     　          　　上代税" & "," & "0000" & "," & "000" & "," & "00000" & "," & "001" & "," & "0000" & "," & "0008" & "," & "0001" & ","
            .Xml下代税 = "Dummy" & ",     　              下代税" & "," & "0000" & "," & "000" & "," & "00000" & "," & "001" & "," & "0000" & "," & "0008" & "," & "0001" & ","

            .Xml送信担当者 = "Dummy" & ",     　      送信担当者" & "," & "0001" & "," & "017" & "," & "00000" & "," & "000" & "," & "0000" & "," & "0008" & "," & "0001" & ","

            ' For file entries the first field is the folder and the second the base name; the OK
            ' entry's Flag 30 is the number of days its files are kept.
            .Xml読込ファイル = "c:\CSV" & "," & "GoodsData" & "," & "0000" & "," & "000" & "," & "00000" & "," & "000" & "," & "0000" & "," & "0000" & "," & "0000" & ","
            .Xml正常ファイル = "c:\CSV_OK" & "," & "OK_File" & "," & "0030" & "," & "000" & "," & "00000" & "," & "000" & "," & "0000" & "," & "0000" & "," & "0000" & ","
            .Xmlエラーファイル = "c:\CSV_NG" & "," & "NG_File" & "," & "0000" & "," & "000" & "," & "00000" & "," & "000" & "," & "0000" & "," & "0000" & "," & "0000" & ","


            ' Header A feeds the first three error-CSV column names from its fields 1, 5 and 6;
            ' header B names the 19 item columns.
            .Xml帳票ヘッダーA = "Dummy" & ",行,店舗ｺｰﾄﾞ,JANコード,商品名,ｴﾗｰ場所,エラー内容,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
            .Xml帳票ヘッダーB = "Dummy" & ",店舗ｺｰﾄﾞ,JANｺｰﾄﾞ,商品ｺｰﾄﾞ,IBIC大分類ｺｰﾄﾞ,IBIC中分類ｺｰﾄﾞ,店大分類ｺｰﾄﾞ,店中分類ｺｰﾄﾞ,仕入先ｺｰﾄﾞ,メーカーｺｰﾄﾞ,税区分,日付,時刻,商品名,商品略称,上代,下代,上代税,下代税,送信担当者ｺｰﾄﾞ,,,,,,,,,,,,,,,,,,,,"
            .Xmlプリンター = ""

        End With

        'Xml作成処理　ファイルを作成して文書に書き込む
        Sw_Write = New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)

        '*** XML出力（シリアライズ） ***'
        serializer.Serialize(Sw_Write, mXml画面定義)

        'ファイルのクローズ
        Sw_Write.Close()

    End Sub


    Public Sub subXml_to_項目Data()

        ' Entry 0 is not a layout line; its col 14 is the master ID that subHome_Key_Down(0) opens
        ' for the staff lookup.
        gudt項目Data(0).intColam = 14

        Dim aryCol As String()

        aryCol = Split(mXml画面定義.Xml名称, ",")              ' Dummy, item name 
        ' The program title is field 1 of the name string; gHeaderTitle is taken later from entry
        ' 1.
        gstrIB6201Title = aryCol(1).Trim

        aryCol = Split(mXml画面定義.xmlTITLE, ",")              ' Dummy, item name 
        ' Entries 1 to 20 follow the XML order; entries 21 to 50 stay empty.
        Call sub各項目定義変換処理(aryCol, 1)

        aryCol = Split(mXml画面定義.xml店舗, ",")                 ' Dummy, Flag,col,Check,Num,Zero,Byte,Null
        Call sub各項目定義変換処理(aryCol, 2)

        aryCol = Split(mXml画面定義.xmlＪＡＮ, ",")
        Call sub各項目定義変換処理(aryCol, 3)

        aryCol = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(aryCol, 4)

        aryCol = Split(mXml画面定義.XmlＩ大分類, ",")
        Call sub各項目定義変換処理(aryCol, 5)

        aryCol = Split(mXml画面定義.XmlＩ中分類, ",")
        Call sub各項目定義変換処理(aryCol, 6)

        aryCol = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(aryCol, 7)

        aryCol = Split(mXml画面定義.Xml中分類, ",")
        Call sub各項目定義変換処理(aryCol, 8)

        aryCol = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(aryCol, 9)

        aryCol = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(aryCol, 10)

        aryCol = Split(mXml画面定義.Xml税区分, ",")
        Call sub各項目定義変換処理(aryCol, 11)

        aryCol = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(aryCol, 12)

        aryCol = Split(mXml画面定義.Xml時刻, ",")
        Call sub各項目定義変換処理(aryCol, 13)

        aryCol = Split(mXml画面定義.Xml商品名, ",")
        Call sub各項目定義変換処理(aryCol, 14)

        aryCol = Split(mXml画面定義.Xml商品略称, ",")
        Call sub各項目定義変換処理(aryCol, 15)

        aryCol = Split(mXml画面定義.Xml上代, ",")
        Call sub各項目定義変換処理(aryCol, 16)

        aryCol = Split(mXml画面定義.Xml下代, ",")
        Call sub各項目定義変換処理(aryCol, 17)

        aryCol = Split(mXml画面定義.Xml上代税, ",")
        Call sub各項目定義変換処理(aryCol, 18)

        aryCol = Split(mXml画面定義.Xml下代税, ",")
        Call sub各項目定義変換処理(aryCol, 19)

        aryCol = Split(mXml画面定義.Xml送信担当者, ",")
        Call sub各項目定義変換処理(aryCol, 20)


        ' Entries 51 to 53 hold the input, OK and error file definitions.
        aryCol = Split(mXml画面定義.Xml読込ファイル, ",")
        Call sub各項目定義変換処理(aryCol, 51)

        aryCol = Split(mXml画面定義.Xml正常ファイル, ",")
        Call sub各項目定義変換処理(aryCol, 52)

        aryCol = Split(mXml画面定義.Xmlエラーファイル, ",")
        Call sub各項目定義変換処理(aryCol, 53)


        aryCol = Split(mXml画面定義.Xml帳票ヘッダーA, ",")

        Call sub帳票ヘッダー項目定義変換処理(aryCol, 1)
        aryCol = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(aryCol, 2)

        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' Uses the command line read in Shown; a first field of "1" switches auto-run on.
        aryCol = Split(mstrCommand, ",")

        Call subＣｏｍｍａｎｄ項目定義変換処理(aryCol)
        If gudtCommandData(1).mstrCommand = "1" Then
            gblnAutoRun = True
        End If


    End Sub
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Needs at least nine fields, and fields 2 to 8 must convert with CInt, or an exception is
        ' raised.
        With gudt項目Data(intI)
            .strDummy = strData(0)                       'Dummy
            .strName = strData(1).Trim              '項目名称
            .intFlag = CInt(strData(2))                   '項目使用すか？
            .intColam = CInt(strData(3))                   '項目のcolam
            .intCheck = CInt(strData(4))               'マスターチェック
            .intNumeric = CInt(strData(5))           '数字に変換の有／無　CHACK
            .intZero = CInt(strData(6))               'ゼロが使えるか
            .intByte = CInt(strData(7))               'バイト数
            .intNULL = CInt(strData(8))               'NULLチェック

            ' Only used entries raise gintMax_colam, and it is never lowered, so it keeps the
            ' highest col seen.
            If gudt項目Data(intI).intFlag > 0 Then     '追加 2010/06/10
                If gudt項目Data(intI).intColam > gintMax_colam Then
                    gintMax_colam = gudt項目Data(intI).intColam
                End If
            End If

        End With
    End Sub

    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer

        ' Field n goes to entry n + 1 for the first five fields, and extra ones are ignored; empty
        ' fields become " ". An empty command line splits into one empty field, so entry 1 becomes
        ' " " and auto-run stays off.
        For intI = 0 To strData.GetUpperBound(0)
            If strData(intI) = Nothing Then
                strData(intI) = " "
            End If
            Select Case intI
                Case 0
                    gudtCommandData(1).mstrCommand = strData(0)
                Case 1
                    gudtCommandData(2).mstrCommand = strData(1)
                Case 2
                    gudtCommandData(3).mstrCommand = strData(2)
                Case 3
                    gudtCommandData(4).mstrCommand = strData(3)
                Case 4
                    gudtCommandData(5).mstrCommand = strData(4)
            End Select
        Next

    End Sub

    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Field 0 is skipped; the string must split into at least 31 fields or an index error is
        ' raised.
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)                'name
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            '   
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            '
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            '
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)

            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            '
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)

        End With

    End Sub

#End Region

    Private Sub SubDataTable_set()

        ' Each master table gets its CD key column and is then filled by its master object for the
        ' company; this must run once, since adding a column whose name already exists throws.
        Call SubDataTable_Tenpo()
        Call SubDataTable_Tanto()
        Call SubDataTable_BUMON()
        Call SubDataTable_SIIRE()
        Call SubDataTable_MAKER()

        Call SubDatatable_DATA()

    End Sub


#Region "DataTable作成"


    Private Sub SubDataTable_Tenpo()

        Dim pk(0) As DataColumn
        Dim NewColumn As DataColumn
        pk(0) = gdtbTenpo.Columns.Add("CD", GetType(Integer))

        gdtbTenpo.PrimaryKey = pk

        ' Every loaded store row starts with UPDATE True.
        NewColumn = gdtbTenpo.Columns.Add("UPDATE", GetType(Boolean))
        NewColumn.DefaultValue = True


        With gobjTenpo

            '会社セット
            .mintKAISYA = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbTenpo)

        End With

    End Sub

    Private Sub SubDataTable_Tanto()


        Dim pk(0) As DataColumn

        pk(0) = gdtbTanto.Columns.Add("CD", GetType(Long))
        gdtbTanto.PrimaryKey = pk

        With gobjTanto
            '会社セット
            .mintKAISYA = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbTanto)
        End With

    End Sub

    Private Sub SubDataTable_BUMON()


        Dim pk(0) As DataColumn

        pk(0) = gdtbbumon.Columns.Add("CD", GetType(Integer))
        gdtbbumon.PrimaryKey = pk

        With gobjBUMON
            '会社セット
            .mintKaisya = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbbumon)
        End With

    End Sub

    Private Sub SubDataTable_SIIRE()


        Dim pk(0) As DataColumn

        pk(0) = gdtbSiire.Columns.Add("CD", GetType(Integer))
        gdtbSiire.PrimaryKey = pk

        With gobjSIIRE
            '会社セット
            .mintKAISYA = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbSiire)
        End With

    End Sub

    Private Sub SubDataTable_MAKER()


        Dim pk(0) As DataColumn

        pk(0) = gdtbmaker.Columns.Add("CD", GetType(Integer))
        gdtbmaker.PrimaryKey = pk

        With gobjMAKER
            '会社セット
            .mintKaisya = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbmaker)
        End With

    End Sub

    Private Function FncTenpo_Check(ByVal intCD As Integer) As Boolean
        Dim aryKey(0) As Object
        Dim NewRow As DataRow
        Dim blnNext As Boolean

        blnNext = True

        ' Code 0 passes without a lookup; any other code must be a key in the table loaded at
        ' start. The BUMON, SIIRE, MAKER and Tanto checks below follow the same rule.
        If intCD <> 0 Then
            aryKey(0) = intCD
            '
            NewRow = gdtbTenpo.Rows.Find(aryKey)
            If NewRow Is Nothing Then
                blnNext = False
            Else

            End If
        End If

        Return blnNext

    End Function

    Private Function FncBUMON_Check(ByVal intCD As Integer) As Boolean
        Dim aryKey(0) As Object
        Dim NewRow As DataRow
        Dim blnNext As Boolean

        blnNext = True

        If intCD <> 0 Then
            aryKey(0) = intCD
            '
            NewRow = gdtbbumon.Rows.Find(aryKey)
            If NewRow Is Nothing Then
                blnNext = False
            Else

            End If
        End If

        Return blnNext

    End Function

    Private Function FncSIIRE_Check(ByVal intCD As Integer) As Boolean
        Dim aryKey(0) As Object
        Dim NewRow As DataRow
        Dim blnNext As Boolean

        blnNext = True

        If intCD <> 0 Then
            aryKey(0) = intCD
            '
            NewRow = gdtbSiire.Rows.Find(aryKey)
            If NewRow Is Nothing Then
                blnNext = False
            Else

            End If
        End If

        Return blnNext

    End Function

    Private Function FncMAKER_Check(ByVal intCD As Integer) As Boolean
        Dim aryKey(0) As Object
        Dim NewRow As DataRow
        Dim blnNext As Boolean

        blnNext = True

        If intCD <> 0 Then
            aryKey(0) = intCD
            '
            NewRow = gdtbmaker.Rows.Find(aryKey)
            If NewRow Is Nothing Then
                blnNext = False
            Else

            End If
        End If

        Return blnNext

    End Function

    Private Function FncTanto_Check(ByVal lngCD As Long) As Boolean

        Dim aryKey(0) As Object
        Dim NewRow As DataRow
        Dim blnNext As Boolean

        blnNext = True

        If lngCD <> 0 Then
            aryKey(0) = lngCD
            '
            NewRow = gdtbTanto.Rows.Find(aryKey)
            If NewRow Is Nothing Then
                blnNext = False
            Else

            End If
        End If

        Return blnNext

    End Function

    Private Function FncDate_Check(ByVal intdate As Integer) As Boolean

        Dim blnNext As Boolean

        blnNext = True

        ' 0 passes; any other value is formatted as 0000/00/00 and must form a real date, so
        ' 12345678 becomes 1234/56/78 and fails.
        If intdate = 0 Then
            GoTo DKWK
        End If

        If IsDate(Format(intdate, "0000/00/00")) Then
        Else
            blnNext = False
        End If

DKWK:

        Return blnNext

    End Function

    Private Function FncTime_Check(ByVal intTime As Integer) As Boolean

        Dim blnNext As Boolean
        Dim intHH As Integer
        Dim intMM As Integer

        blnNext = True

        ' Splits an HHmmss number: 123059 gives HH 12 and MM 30 and passes, 126000 fails on
        ' minutes and 240000 on hours. 0 and 999999 pass, and seconds are not checked.
        intHH = Int(intTime / 10000)
        intMM = Int((intTime / 100) Mod 100)

        If intTime = 0 Or intTime = 999999 Then

        Else
            If intHH < 24 Then
                If intMM >= 60 Then
                    blnNext = False
                End If
            Else
                blnNext = False
            End If
        End If
        Return blnNext

    End Function
#End Region

#Region "データーデータ作成"
    Private Sub SubDatatable_DATA()

        Dim pk(0) As DataColumn
        Dim NewColumn As DataColumn
        ' LINE is the key that links each row to its line in the input during post-processing.
        pk(0) = gdtbDATA.Columns.Add("LINE", GetType(Integer))
        NewColumn = gdtbDATA.Columns("LINE")
        NewColumn.DefaultValue = 0
        gdtbDATA.PrimaryKey = pk

        NewColumn = gdtbDATA.Columns.Add("TENPO", GetType(Integer))
        NewColumn = gdtbDATA.Columns("TENPO")
        NewColumn.DefaultValue = 0

        NewColumn = gdtbDATA.Columns.Add("JAN", GetType(Long))
        NewColumn = gdtbDATA.Columns("JAN")
        NewColumn.DefaultValue = 0

        NewColumn = gdtbDATA.Columns.Add("SYOHN", GetType(String))
        NewColumn = gdtbDATA.Columns("SYOHN")
        NewColumn.DefaultValue = ""

        NewColumn = gdtbDATA.Columns.Add("IBDBNRI", GetType(String))
        NewColumn = gdtbDATA.Columns("IBDBNRI")
        NewColumn.DefaultValue = 0

        NewColumn = gdtbDATA.Columns.Add("IBBUNRI", GetType(String))
        NewColumn = gdtbDATA.Columns("IBBUNRI")
        NewColumn.DefaultValue = 0


        NewColumn = gdtbDATA.Columns.Add("DBNRI", GetType(String))
        NewColumn = gdtbDATA.Columns("DBNRI")
        NewColumn.DefaultValue = 0

        NewColumn = gdtbDATA.Columns.Add("BUNRI", GetType(Integer))
        NewColumn = gdtbDATA.Columns("BUNRI")
        NewColumn.DefaultValue = 0

        NewColumn = gdtbDATA.Columns.Add("SIIRE", GetType(Integer))
        NewColumn = gdtbDATA.Columns("SIIRE")
        NewColumn.DefaultValue = 0

        NewColumn = gdtbDATA.Columns.Add("MAKER", GetType(Integer))
        NewColumn = gdtbDATA.Columns("MAKER")
        NewColumn.DefaultValue = 0

        NewColumn = gdtbDATA.Columns.Add("TAX", GetType(Integer))
        NewColumn = gdtbDATA.Columns("TAX")
        NewColumn.DefaultValue = 0

        NewColumn = gdtbDATA.Columns.Add("DATE1", GetType(Integer))
        NewColumn = gdtbDATA.Columns("DATE1")
        NewColumn.DefaultValue = 0

        NewColumn = gdtbDATA.Columns.Add("TIME1", GetType(Integer))
        NewColumn = gdtbDATA.Columns("TIME1")
        NewColumn.DefaultValue = 0


        NewColumn = gdtbDATA.Columns.Add("NM", GetType(String))
        NewColumn = gdtbDATA.Columns("NM")
        NewColumn.DefaultValue = ""

        NewColumn = gdtbDATA.Columns.Add("NM1", GetType(String))
        NewColumn = gdtbDATA.Columns("NM1")
        NewColumn.DefaultValue = ""

        NewColumn = gdtbDATA.Columns.Add("UKIN", GetType(Decimal))
        NewColumn = gdtbDATA.Columns("UKIN")
        NewColumn.DefaultValue = 0

        NewColumn = gdtbDATA.Columns.Add("DKIN", GetType(Decimal))
        NewColumn = gdtbDATA.Columns("DKIN")
        NewColumn.DefaultValue = 0

        NewColumn = gdtbDATA.Columns.Add("UKINS", GetType(Decimal))
        NewColumn = gdtbDATA.Columns("UKINS")
        NewColumn.DefaultValue = 0

        NewColumn = gdtbDATA.Columns.Add("DKINS", GetType(Decimal))
        NewColumn = gdtbDATA.Columns("DKINS")
        NewColumn.DefaultValue = 0

        NewColumn = gdtbDATA.Columns.Add("TANTO", GetType(String))
        NewColumn = gdtbDATA.Columns("TANTO")
        NewColumn.DefaultValue = 0

        ' ERR starts as "O" for passed and is replaced by a one-letter code on failure; ERRNAME
        ' names the failing item.
        NewColumn = gdtbDATA.Columns.Add("ERR", GetType(String))
        NewColumn = gdtbDATA.Columns("ERR")
        NewColumn.DefaultValue = "O"

        NewColumn = gdtbDATA.Columns.Add("ERRNAME", GetType(String))
        NewColumn = gdtbDATA.Columns("ERRNAME")
        NewColumn.DefaultValue = " "

        '
        NewColumn = gdtbDATA.Columns.Add("UPDATE", GetType(Integer))
        NewColumn = gdtbDATA.Columns("UPDATE")
        NewColumn.DefaultValue = 0

        NewColumn = gdtbDATA.Columns.Add("UPTIME", GetType(Integer))
        NewColumn = gdtbDATA.Columns("UPTIME")
        NewColumn.DefaultValue = 0

        NewColumn = gdtbDATA.Columns.Add("SYOHNUP", GetType(Boolean))
        NewColumn = gdtbDATA.Columns("SYOHNUP")
        NewColumn.DefaultValue = False


        ' The z columns keep each field's raw text for the error outputs, whether or not it
        ' converted.
        NewColumn = gdtbDATA.Columns.Add("zTENPO", GetType(String))
        NewColumn = gdtbDATA.Columns("zTENPO")
        NewColumn.DefaultValue = ""

        NewColumn = gdtbDATA.Columns.Add("zJAN", GetType(String))
        NewColumn = gdtbDATA.Columns("zJAN")
        NewColumn.DefaultValue = ""

        NewColumn = gdtbDATA.Columns.Add("zSYOHN", GetType(String))
        NewColumn = gdtbDATA.Columns("zSYOHN")
        NewColumn.DefaultValue = ""

        '
        NewColumn = gdtbDATA.Columns.Add("zIBDBNRI", GetType(String))
        NewColumn = gdtbDATA.Columns("zIBDBNRI")
        NewColumn.DefaultValue = ""
        NewColumn = gdtbDATA.Columns.Add("zIBBUNRI", GetType(String))
        NewColumn = gdtbDATA.Columns("zIBBUNRI")
        NewColumn.DefaultValue = ""

        NewColumn = gdtbDATA.Columns.Add("zDBNRI", GetType(String))
        NewColumn = gdtbDATA.Columns("zDBNRI")
        NewColumn.DefaultValue = ""
        NewColumn = gdtbDATA.Columns.Add("zBUNRI", GetType(String))
        NewColumn = gdtbDATA.Columns("zBUNRI")
        NewColumn.DefaultValue = ""


        NewColumn = gdtbDATA.Columns.Add("zSIIRE", GetType(String))
        NewColumn = gdtbDATA.Columns("zSIIRE")
        NewColumn.DefaultValue = ""

        NewColumn = gdtbDATA.Columns.Add("zMAKER", GetType(String))
        NewColumn = gdtbDATA.Columns("zMAKER")
        NewColumn.DefaultValue = ""

        NewColumn = gdtbDATA.Columns.Add("zTAX", GetType(String))
        NewColumn = gdtbDATA.Columns("zTAX")
        NewColumn.DefaultValue = ""

        NewColumn = gdtbDATA.Columns.Add("zDATE1", GetType(String))
        NewColumn = gdtbDATA.Columns("zDATE1")
        NewColumn.DefaultValue = ""

        NewColumn = gdtbDATA.Columns.Add("zTIME1", GetType(String))
        NewColumn = gdtbDATA.Columns("zTIME1")
        NewColumn.DefaultValue = ""

        NewColumn = gdtbDATA.Columns.Add("zNM", GetType(String))
        NewColumn = gdtbDATA.Columns("zNM")
        NewColumn.DefaultValue = ""

        NewColumn = gdtbDATA.Columns.Add("zNM1", GetType(String))
        NewColumn = gdtbDATA.Columns("zNM1")
        NewColumn.DefaultValue = ""
        '
        NewColumn = gdtbDATA.Columns.Add("zUKIN", GetType(String))
        NewColumn = gdtbDATA.Columns("zUKIN")
        NewColumn.DefaultValue = ""
        NewColumn = gdtbDATA.Columns.Add("zDKIN", GetType(String))
        NewColumn = gdtbDATA.Columns("zDKIN")
        NewColumn.DefaultValue = ""
        NewColumn = gdtbDATA.Columns.Add("zUKINS", GetType(String))
        NewColumn = gdtbDATA.Columns("zUKINS")
        NewColumn.DefaultValue = ""
        NewColumn = gdtbDATA.Columns.Add("zDKINS", GetType(String))
        NewColumn = gdtbDATA.Columns("zDKINS")
        NewColumn.DefaultValue = ""
        NewColumn = gdtbDATA.Columns.Add("zTANTO", GetType(String))
        NewColumn = gdtbDATA.Columns("zTANTO")
        NewColumn.DefaultValue = ""


    End Sub
#End Region

#Region "ＰＤＦファイル読込処理"

    Private Function subPDFFile_Out() As Integer

        ' Opens the common save dialog for a PDF in gstrIniPDF_PATH, named from the header title
        ' without spaces plus _IB6201.PDF, and shows a message for the status; the caller makes
        ' the PDF only when the status is 0.
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        ' 
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        'ファイル選択処理
        gobjCommDB.pfcCSV_Write_Main()

        '選択結果の詳細は、呼び出し側で処理
        Dim intMsgCode As Integer

        'メッセージビットのみを返すパターン
        intMsgCode = gobjCommDB.mintCSV_Write_Status

        If intMsgCode = 0 Then
            With gobjCommDB
                If .FncGET_MSG(29, 29) Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP.cntsubFP_Disp(5)

        ElseIf intMsgCode = 1 Then

            With gobjCommDB
                If .FncGET_MSG(22, 22) Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP.cntsubFP_Disp(5)
        ElseIf intMsgCode = 2 Then
            With gobjCommDB
                If .FncGET_MSG(23, 23) Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP.cntsubFP_Disp(5)

        Else

            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP.cntsubFP_Disp(5)


        End If

        Return intMsgCode

    End Function

#End Region

#Region "実行処理"


    Private Function Fnc実行処理() As Boolean

        Dim intI As Integer
        Dim intZ As Integer
        Dim blnNext As Boolean
        Dim NewRow As DataRow

        ' Writes each row whose ERR is "O" in its own transaction, committed only when
        ' FncSYOHN_Write succeeds. A failing row gets S and 商品MF, the loop goes on, and the
        ' function returns False.
        intZ = 0

        blnNext = True

        gintSYOHN_Co = 0
        gintSYOHN_UCo = 0
        gintSYOHN_ICo = 0

        lblSYOHN_Co.Text = "0"
        lblSYOHN_Co.Refresh()

        CntFP.mcntFPstrMsg = "データを更新中です。"
        CntFP.cntsubFP_Disp(5)

        ' The bar's maximum is the number of rows that passed reading; intZ counts the rows tried.
        CntFP.mcntFPintPbar(0) = gintOK_Co
        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)
        CntFP.Refresh()

        For intI = 0 To gdtbDATA.Rows.Count - 1
            NewRow = gdtbDATA.Rows(intI)
            If CStr(NewRow("ERR")) = "O" Then
                intZ = intZ + 1

                ' The transaction is opened on the form's connection, which Load made the same one
                ' the product object uses.
                mtrnOracle = mcnnMate.BeginTransaction()
                gobjSyohn.mtrnOracle = mtrnOracle
                If FncSYOHN_Write(NewRow) Then
                    gintSYOHN_Co = gintSYOHN_Co + 1
                    ' The stamp is set only after a successful write; post-processing copies it
                    ' into the OK file.
                    NewRow("UPDATE") = CInt(Format(Now(), "yyyyMMdd"))
                    NewRow("UPTIME") = CInt(Format(Now(), "HHmmss"))
                    mtrnOracle.Commit()
                Else
                    NewRow("ERR") = "S"
                    NewRow("ERRNAME") = "商品MF"
                    blnNext = False
                End If


                ' The counter label refreshes when the row index is a multiple of 10, and again
                ' after the loop.
                If intI Mod 10 = 0 Then

                    lblSYOHN_Co.Text = Format(gintSYOHN_Co, "#,##0")
                    lblSYOHN_Co.Refresh()

                End If


                CntFP.mcntFPintPbar(1) = intZ

                CntFP.cntsubFP_Disp(6)

                CntFP.Refresh()
            End If

        Next
        lblSYOHN_Co.Text = Format(gintSYOHN_Co, "#,##0")
        lblSYOHN_Co.Refresh()

        gobjCommDB.psbログ出力("商品を " & Format(gintSYOHN_ICo, "#0") & " 追加しました。")
        gobjCommDB.psbログ出力("商品を " & Format(gintSYOHN_UCo, "#0") & " 変更しました。")

        CntFP.mcntFPstrMsg = "データを更新終了しました。"
        CntFP.cntsubFP_Disp(5)

        Return blnNext

    End Function

    Private Function FncSYOHN_Write(ByVal ROW As DataRow) As Boolean
        Dim blnNext As Boolean
        Dim blnUp As Boolean
        Dim intI As Integer
        Dim strsql As String

        ' Fills the product object's first record from the row and runs an update when SYOHNUP is
        ' True, an insert otherwise. It then calls Fnc送信商品ファイル処理 with 3 and then with 1, and
        ' returns True only when the SQL and both calls succeed.
        blnNext = True
        blnUp = ROW("SYOHNUP")

        strsql = ""
        With gobjSyohn
            .mintKaisya = gintIni会社
            .sub商品_Clear_All()

            'SYSDATE取得
            .mobjcommDB.mintSYSDATE = Format(Now(), "yyyyMMdd")
            .mobjcommDB.mintSYSDATE_Time = Format(Now(), "HHmmss")

            With .mudtSYOHN(0)
                .mintKAISYA = gintIni会社

                .mintTENPO = ROW("TENPO")
                .mlngCD = ROW("JAN")
                ' Names are cut to 50 and 32 Shift_JIS bytes.
                .mstrNM = Fncバイトカット(ROW("NM"), 50)
                .mstrKANA = Fncバイトカット(ROW("NM1"), 32)
                .mdecDKIN = CDec(ROW("DKIN"))
                .mdecDKINS = CDec(ROW("DKINS"))
                .mdecUKIN = CDec(ROW("UKIN"))
                .mdecUKINS = CDec(ROW("UKINS"))
                .mintBUMON = ROW("BUNRI")
                .mintSIIRE = ROW("SIIRE")
                .mintMAKER = ROW("MAKER")
                .mintURITAX = ROW("TAX")

                .mintTNMTNO = gintIni端末  '2010/12/16 Ｐ登録対応
                .mstrPGMID = gstrPGMID

            End With

            ' For an update all 81 flags are cleared first, and only 5, 6, 8, 9, 15 and 32 to 36
            ' are set before the update SQL is built.
            If blnUp Then
                For intI = 0 To 80
                    .mbln有効(intI) = False
                Next
                .mbln有効(5) = True
                .mbln有効(6) = True
                .mbln有効(8) = True
                .mbln有効(9) = True
                .mbln有効(32) = True
                .mbln有効(33) = True
                .mbln有効(34) = True
                .mbln有効(35) = True
                .mbln有効(36) = True
                .mbln有効(15) = True

                Call .subSYOHN_UpDate_SQL(strsql)

                blnNext = .FncSQL_write_Exec_No(strsql)
                If blnNext Then

                    gintSYOHN_UCo = gintSYOHN_UCo + 1

                End If

            Else

                Call .subSYOHN_Insert_SQL(strsql)
                blnNext = .FncSQL_write_Exec_No(strsql)
                If blnNext Then

                    gintSYOHN_ICo = gintSYOHN_ICo + 1

                End If

            End If

            ' The second call runs only when the first succeeds.
            If blnNext Then
                If .Fnc送信商品ファイル処理(3) Then
                    If .Fnc送信商品ファイル処理(1) Then
                    Else
                        blnNext = False

                    End If
                Else
                    blnNext = False

                End If
            End If
        End With

        Return blnNext

    End Function

#End Region

    Sub sub画面初期化()
        ' Shows the three paths, blanks the counts, and restores the start-up key set: F1, F10,
        ' Shift+F1 and Shift+F5 on, the other listed keys off.
        txtRead_File.Text = gstrReadFile
        txtOK_File.Text = gstrOKFile
        txtNG_File.Text = gstrNGFile

        lblRead_Co.Text = ""
        lblOK_Co.Text = ""
        lblNG_Co.Text = ""
        lblSYOHN_Co.Text = ""


        ' The note appears whenever the error file exists.
        If System.IO.File.Exists(gstrNGFile) Then
            lblERR_Memo.Text = "エラーデーターがあります。確認してください。"
        Else
            lblERR_Memo.Text = ""
        End If

        Fkey(1) = True
        Fkey(3) = False
        Fkey(5) = False
        Fkey(6) = False
        Fkey(7) = False
        Fkey(8) = False
        Fkey(10) = True
        Fkey(9) = False
        Fkey(11) = False
        Fkey(12) = False
        Fkey(13) = True
        Fkey(17) = True
        Fkey(21) = False
        subFkey_Function()
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)

        CntFP.mcntFPintPbar(0) = 0
        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)

    End Sub

    ''' <summary>
    ''' Cuts strData to at most intByte Shift_JIS bytes without splitting a character.
    ''' </summary>
    Private Function Fncバイトカット(ByVal strData As String, ByVal intByte As Integer) As String
        Dim intLen As Integer

        intLen = strData.Length
        ' Drops one character at a time from the end until the byte count fits; "ＡＢＣ" (6 bytes)
        ' with a limit of 5 becomes "ＡＢ" (4 bytes). An empty string comes back empty.
        Do While Shift_JIS.GetByteCount(strData.Substring(0, intLen)) > intByte
            intLen = intLen - 1
        Loop

        Return strData.Substring(0, intLen)
    End Function

    ''' <summary>
    ''' Deletes the OK files (name_yyyyMMdd.csv) in the OK folder whose day lies more than the OK
    ''' line's Flag days before today; other files stay.
    ''' </summary>
    Private Sub SubOK_FIle_Delete()
        Dim strFile As String
        Dim datDay As Date

        ' Nothing is deleted when the OK folder does not exist.
        If Not Directory.Exists(gudt項目Data(52).strDummy) Then
            Exit Sub
        End If

        For Each strFile In Directory.GetFiles(gudt項目Data(52).strDummy, gudt項目Data(52).strName & "_*.csv")
            ' The text after the base name and underscore must parse exactly as yyyyMMdd; files
            ' that do not match are kept.
            If Date.TryParseExact(Path.GetFileNameWithoutExtension(strFile).Substring(gudt項目Data(52).strName.Length + 1),
                                  "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, datDay) Then
                ' With the default Flag of 30, a file dated 31 days before today is deleted, while
                ' one dated exactly 30 days back is kept.
                If datDay < Today.AddDays(-gudt項目Data(52).intFlag) Then
                    File.Delete(strFile)
                End If
            End If
        Next
    End Sub
End Class
