' Holds the program-wide state shared by the import form and its dialogs. This includes the
' settings copied from the common initial settings at load, the master-access objects and the
' DataTables they fill, and the CSV paths, streams and lock flags. It also holds the layout arrays
' parsed from the XML definition and the read and update counters. Load fills the settings and
' gives every master object one connection, and Shown parses the layout and builds the tables. The
' read, execute and post-process steps then hand data to one another only through these fields, so
' they must run in that order.
Option Explicit On
Option Compare Binary

Imports System.Data.OleDb
Imports System
Imports System.IO
Imports System.Data.OracleClient
Imports System.Data.SqlClient
Imports System.Text.Encoding


Imports System.Math
Imports System.Runtime.Serialization.Formatters.Binary

Module ModIB6201_Main

    Public gstrSQL As String
    ''' <summary>
    ''' Passed to the common logging and CSV-writing calls and built into the error CSV and PDF file
    ''' names.
    ''' </summary>
    Public gstrPGMID As String = "IB6201"
    Public gstrName As String
    ''' <summary>
    ''' Set at load to "Ver " plus the product version and shown in the header panel.
    ''' </summary>
    Public gstrVER As String

    Public glng処理件数 As Long 'テーブルの全件数

    ''' <summary>
    ''' Both start values are read from gobjCommDB after pfcGetSysdate refreshes them during form
    ''' load.
    ''' </summary>
    Public gintSTART_Date As Integer      '処理開始時刻
    Public gintSTART_Time As Integer      '処理開始時刻

    'INIファイル読み込み
    Public gintIni会社 As Integer         '弊社会社コード
    Public gintIni店舗 As Integer         '弊社店舗コード
    Public gstrIni名称 As String          '弊社名称
    Public gintIni端末 As Integer         '弊社コンピューター
    Public gstrIni端末名称 As String      'コンピューター名称
    ''' <summary>
    ''' Replaced by the staff member accepted at the staff check, and written back to the initial
    ''' settings when the form closes.
    ''' </summary>
    Public glngIni担当者 As Long          '担当者ID
    Public gintIni複数起動 As Integer    '複数起動フラグ
    Public gstrIniオラクル As String      'オラクル接続
    Public gstrIniCSV_READ_PATH As String 'オーダーCSVファイル読込パス
    Public gstrIniCSV_READ_PATHLast As String '前回オーダーCSVファイル読込パス
    Public gintIniCSV_READ_Last As Integer 'オーダーＣＳＶ前回起動値
    Public gstrIniCSV_WRITE_PATH As String 'オーダーCSVファイル書込パス
    ''' <summary>
    ''' Updated only after an error CSV was fully written, and saved back to the initial settings on
    ''' close.
    ''' </summary>
    Public gstrIniCSV_WRITE_PATHLast As String '前回オーダーCSVファイル書込パス
    ''' <summary>
    ''' When 1, the error-CSV save dialog starts in the last folder used instead of
    ''' gstrIniCSV_WRITE_PATH.
    ''' </summary>
    Public gintIniCSV_WRITE_Last As Integer 'オーダーＣＳＶ書込前回起動値
    Public gstrIniEXCEL_PATH As String    'EXCELファイルパス
    ''' <summary>
    ''' Folder offered by default when the error list is saved as PDF.
    ''' </summary>
    Public gstrIniPDF_PATH As String      'PDFファイルパス
    Public gstrIniLOG_PATH As String      'LOGファイルLocation
    Public gstrIniLOG As String           'LOG出力するがしないか
    Public gintIni端末Level As Integer            '弊社コンピュータ−レベル
    ''' <summary>
    ''' Replaced by the level of the accepted staff member and saved back on close.
    ''' </summary>
    Public gintIni担当Level As Integer         '担当レベル
    Public gintIniメンテMode As Integer        'メンテナンスモード
    Public gblnIni実行chk As Boolean          '実行チェックの有無
    Public gintIniSuperPassWord As Integer    'スーパーパスワード
    Public gintIniPrintNo As Integer          'Print名設定値
    Public gintIni検索 As Integer         '検索
    Public gintIni処理店舗 As Integer         '処理店舗
    Public gstrIniプリンター As String        'プリンター
    Public gintIni週開始曜日 As Integer      '週開始曜日
    Public gintIni下代表示 As Integer         '下代表示区分
    Public gintIniTotalPage As Integer        '合計ページ行数

    Public UserClassName As String

    ''' <summary>
    ''' Background and foreground pairs for function-key buttons; the form uses the フリー, 新規, 変更, 削除
    ''' and 印字 pairs for F5 to F9.
    ''' </summary>
    Public gcolBフリー As Color
    Public gcolFフリー As Color
    Public gcolB有効 As Color
    Public gcolF有効 As Color
    Public gcolB参照 As Color
    Public gcolB新規 As Color
    Public gcolF新規 As Color
    Public gcolB変更 As Color
    Public gcolF変更 As Color
    Public gcolB削除 As Color
    Public gcolF削除 As Color
    Public gcolB印字 As Color
    Public gcolF印字 As Color

    '*◇******************************************************************************************
    'メイン処理
    '*◇******************************************************************************************
    Public gstrMsg As String          'メッセージ内容
    Public gintMsgCode As Integer         'メッセージコード
    Public gintMsgHenkou As Integer         'メッセージ内容変更有り(1)無し(0)
    Public gintMsgKey As Integer          'メッセージ表示後のキーを保存
    Public gintMsgStatus As Integer         'メッセージ表示後のステータス（ボタン）


    Public gstrAPL_PATH As String         'このプログラムのパス

    ''' <summary>
    ''' Master-access objects shared by the form; Load gives each the common object's connection and
    ''' the common object itself before any lookup, and FormClosed sets several of them to Nothing.
    ''' </summary>
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjTanto As New clsTANTO.mclsTANTO
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobjCommDB As New clsCommDB.mclsCommDB
    Public gobjBUMON As New clsBUMON.mclsBUMON
    Public gobjTaxmf As New clsTAXMF.mclsTAXMF
    Public gobj共通TAX As New cls共通.mclsTAX
    Public gobjSyohn As New clsSYOHN.mclsSYOHN
    Public gobjSIIRE As New clsSIIRE.mclsSIIRE
    Public gobjJan As New clsJAN
    Public gobjMAKER As New clsMAKER.mclsMAKER
    Public gobjPassWord As New frmPASSWORD_IN.mfrmPASSWORD_IN
    Public gobjMASTER_get As New frmMASTER_GET.mfrmMASTER_GET

    ''' <summary>
    ''' Lookup tables keyed on CD, filled once at startup and searched by the master checks while
    ''' reading.
    ''' </summary>
    Public gdtbTenpo As New DataTable
    Public gdtbTanto As New DataTable
    Public gdtbbumon As New DataTable
    Public gdtbSiire As New DataTable
    Public gdtbmaker As New DataTable
    ''' <summary>
    ''' One row per data line of the input file, keyed by LINE, holding converted values, raw text,
    ''' the error code and the update stamp.
    ''' </summary>
    Public gdtbDATA As New DataTable

    Public gblnERROR As Boolean

    Public gudtSYSTM() As clsSYSTM.SYSTMデータ
    Public gudtTENPO() As clsTENPO.TENPOデータ
    Public gintKENCODE() As Integer '県コードと県略称と都道府県(Ｐ用)

    '帳票印字タイプ（プレビューまたは印字）
    Public gintPrintType As Integer

    ''' <summary>
    ''' Replaced at load by the common object's connection when still closed; the execute step opens
    ''' its transactions on it.
    ''' </summary>
    Public mcnnMate As New OracleConnection
    ''' <summary>
    ''' Held open with ReadWrite access and no sharing so no other program can use the files between
    ''' reading and post-processing; each lock flag below records whether its stream is open, so
    ''' only open streams get closed.
    ''' </summary>
    Public Fs_READ As FileStream
    Public Fs_OK As FileStream
    Public Fs_NG As FileStream

    Public gblnRead_File_Lock As Boolean
    Public gblnOK_File_Lock As Boolean
    Public gblnNG_File_Lock As Boolean

    ''' <summary>
    ''' Set when the first command-line field is "1"; Shown then reads, writes and post-processes
    ''' without user input and closes the form.
    ''' </summary>
    Public gblnAutoRun As Boolean

    Public gHeaderTitle As String

    Public gudtTitleData() As TitleData    '画面定義
    ''' <summary>
    ''' Entry 0 holds only the master ID 14 for the staff lookup, 1 to 20 the title and item
    ''' entries, and 51 to 53 the input, OK and error file entries of the layout.
    ''' </summary>
    Public gudt項目Data(53) As 項目Data    '画面定義
    ''' <summary>
    ''' Entries 1 and 2 hold the two report-header strings; entry 0 stays empty.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(2) As 帳票ヘッダー項目 '帳票設定
    Public gstrIB6201Title As String
    Public gstrPrinterNm As String

    ''' <summary>
    ''' Entries 1 to 5 take the first five comma-separated command-line fields; entry 0 stays empty.
    ''' </summary>
    Public gudtCommandData(5) As CommandData   'コマンドライン定義
    Public gstrCommand As String

    ''' <summary>
    ''' Full paths built in Shown from the folder and name of layout entries 51 to 53; the OK file
    ''' name also carries today's date as yyyyMMdd.
    ''' </summary>
    Public gstrReadFile As String
    Public gstrOKFile As String
    Public gstrNGFile As String

    ''' <summary>
    ''' Highest col among layout entries whose Flag is above 0; a data line with fewer fields is
    ''' rejected as a whole.
    ''' </summary>
    Public gintMax_colam As Integer
    ''' <summary>
    ''' Number of the current data line counted from 1 without the header; it becomes the LINE key
    ''' of each row.
    ''' </summary>
    Public gintLine As Integer
    ''' <summary>
    ''' Counts of data lines that passed and failed the read checks.
    ''' </summary>
    Public gintOK_Co As Integer
    Public gintNG_Co As Integer

    ''' <summary>
    ''' gintSYOHN_Co counts rows written, gintSYOHN_UCo the updates and gintSYOHN_ICo the inserts;
    ''' all are reset at the start of each execute step.
    ''' </summary>
    Public gintSYOHN_Co As Integer
    Public gintSYOHN_UCo As Integer
    Public gintSYOHN_ICo As Integer
    Public gintJAN_Co As Integer
    Public gintJAN_UCo As Integer
    Public gintJAN_ICo As Integer

    Public Structure TitleData
        Dim strName As String
    End Structure

    ''' <summary>
    ''' One line of the layout file: Dummy (the folder for the file lines), name, Flag, col, Check,
    ''' Num, Zero, Byte, Null.
    ''' </summary>
    Public Structure 項目Data
        Dim strDummy As String
        Dim strName As String
        ''' <summary>
        ''' For item entries 1 means the field is read from the file; for the OK-file entry it is
        ''' the number of days an OK file is kept.
        ''' </summary>
        Dim intFlag As Integer
        ''' <summary>
        ''' Position of the field in a CSV line, counted from 1.
        ''' </summary>
        Dim intColam As Integer
        Dim intCheck As Integer
        Dim intNumeric As Integer
        Dim intZero As Integer
        Dim intByte As Integer
        Dim intNULL As Integer
    End Structure

    ''' <summary>
    ''' Thirty names taken from fields 1 to 30 of a report-header string; field 0 is skipped.
    ''' </summary>
    Public Structure 帳票ヘッダー項目
        Dim mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5 As String
        Dim mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
        Dim mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15 As String
        Dim mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
        Dim mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25 As String
        Dim mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    Public Structure CommandData
        Dim mstrCommand As String
    End Structure

End Module
