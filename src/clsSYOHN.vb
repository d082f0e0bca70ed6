Option Explicit On
Option Compare Binary

Imports System.Data.OracleClient
Imports System.Text.RegularExpressions

Namespace clsSYOHN

    ''' <summary>
    ''' One product row of SYOHN as the import fills it.
    ''' </summary>
    Public Structure SYOHNデータ
        Dim mintKAISYA As Integer
        Dim mintTENPO As Integer
        Dim mlngCD As Long
        Dim mstrNM As String
        Dim mstrKANA As String
        Dim mdecDKIN As Decimal
        Dim mdecDKINS As Decimal
        Dim mdecUKIN As Decimal
        Dim mdecUKINS As Decimal
        Dim mintBUMON As Integer
        Dim mintSIIRE As Integer
        Dim mintMAKER As Integer
        Dim mintURITAX As Integer
        Dim mintTNMTNO As Integer
        Dim mstrPGMID As String
    End Structure

    ''' <summary>
    ''' 商品マスター (SYOHN): the existence check, the insert or update of one product and its rows
    ''' in the send file SYOHNSND, all run in mtrnOracle.
    ''' </summary>
    Public Class mclsSYOHN
        Inherits clsMASTER.mclsMASTER

        Public mtrnOracle As OracleTransaction

        'fncSyohn_Check のキー (with mintKaisya)
        Public mintTenpo As Integer
        Public mlngCd As Long

        ''' <summary>
        ''' The fields the update sets; only the indexes in mstr有効列 have a column.
        ''' </summary>
        Public mbln有効(80) As Boolean
        Public mudtSYOHN(0) As SYOHNデータ

        ''' <summary>
        ''' The column of SYOHN for each mbln有効 index; the column name is also the parameter name.
        ''' </summary>
        Private ReadOnly mstr有効列 As New Dictionary(Of Integer, String) From {
            {5, "NM"}, {6, "KANA"}, {8, "BUMON"}, {9, "SIIRE"}, {15, "MAKER"},
            {32, "URITAX"}, {33, "UKIN"}, {34, "UKINS"}, {35, "DKIN"}, {36, "DKINS"}}

        '送信区分 (:SNDKBN)
        Private mintSNDKBN As Integer

        ''' <summary>
        ''' True when the product mintKaisya, mintTenpo, mlngCd is in SYOHN.
        ''' </summary>
        Public Function fncSyohn_Check() As Boolean
            Return fncSQL_Fill("SELECT CD FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD",
                New DataTable, "KAISYA", mintKaisya, "TENPO", mintTenpo, "CD", mlngCd)
        End Function

        Public Sub sub商品_Clear_All()
            mudtSYOHN(0) = New SYOHNデータ
        End Sub

        ''' <summary>
        ''' UPDATE of the fields whose mbln有効 flag is on, with the update stamp.
        ''' </summary>
        Public Sub subSYOHN_UpDate_SQL(ByRef strSQL As String)
            strSQL = "UPDATE SYOHN SET "
            For Each kv In mstr有効列
                If mbln有効(kv.Key) Then
                    strSQL = strSQL & kv.Value & " = :" & kv.Value & ", "
                End If
            Next
            strSQL = strSQL & "UPDDATE = :NOWDATE, UPDTIME = :NOWTIME, TNMTNO = :TNMTNO, PGMID = :PGMID" &
                " WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD"
        End Sub

        Public Sub subSYOHN_Insert_SQL(ByRef strSQL As String)
            strSQL = "INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, KANA, BUMON, SIIRE, MAKER, URITAX," &
                " UKIN, UKINS, DKIN, DKINS, INSDATE, INSTIME, UPDDATE, UPDTIME, TNMTNO, PGMID)" &
                " VALUES (:KAISYA, :TENPO, :CD, :NM, :KANA, :BUMON, :SIIRE, :MAKER, :URITAX," &
                " :UKIN, :UKINS, :DKIN, :DKINS, :NOWDATE, :NOWTIME, :NOWDATE, :NOWTIME, :TNMTNO, :PGMID)"
        End Sub

        ''' <summary>
        ''' Runs strSQL in mtrnOracle with the parameters it names, from mudtSYOHN(0), the stamp
        ''' in mobjcommDB and the send kind. On an error the transaction is rolled back and False
        ''' returned.
        ''' </summary>
        Public Function FncSQL_write_Exec_No(ByVal strSQL As String) As Boolean
            Dim cmd As New OracleCommand(strSQL, mcnnMate)
            Dim objValue As Dictionary(Of String, Object)

            cmd.Transaction = mtrnOracle
            With mudtSYOHN(0)
                objValue = New Dictionary(Of String, Object) From {
                    {"KAISYA", .mintKAISYA}, {"TENPO", .mintTENPO}, {"CD", .mlngCD},
                    {"NM", .mstrNM}, {"KANA", .mstrKANA}, {"BUMON", .mintBUMON},
                    {"SIIRE", .mintSIIRE}, {"MAKER", .mintMAKER}, {"URITAX", .mintURITAX},
                    {"UKIN", .mdecUKIN}, {"UKINS", .mdecUKINS}, {"DKIN", .mdecDKIN},
                    {"DKINS", .mdecDKINS}, {"TNMTNO", .mintTNMTNO}, {"PGMID", .mstrPGMID},
                    {"NOWDATE", mobjcommDB.mintSYSDATE}, {"NOWTIME", mobjcommDB.mintSYSDATE_Time},
                    {"SNDKBN", mintSNDKBN}}
            End With
            For Each kv In objValue
                If Regex.IsMatch(strSQL, ":" & kv.Key & "\b") Then
                    cmd.Parameters.AddWithValue(kv.Key, kv.Value)
                End If
            Next

            Try
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                mtrnOracle.Rollback()
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Copies the product mudtSYOHN(0) names into SYOHNSND with send kind intKBN.
        ''' </summary>
        Public Function Fnc送信商品ファイル処理(ByVal intKBN As Integer) As Boolean
            mintSNDKBN = intKBN
            Return FncSQL_write_Exec_No("INSERT INTO SYOHNSND (KAISYA, TENPO, CD, SNDKBN, NM, KANA," &
                " BUMON, SIIRE, MAKER, URITAX, UKIN, UKINS, DKIN, DKINS, SNDDATE, SNDTIME, TNMTNO, PGMID)" &
                " SELECT KAISYA, TENPO, CD, :SNDKBN, NM, KANA, BUMON, SIIRE, MAKER, URITAX, UKIN, UKINS," &
                " DKIN, DKINS, :NOWDATE, :NOWTIME, :TNMTNO, :PGMID FROM SYOHN" &
                " WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD")
        End Function

    End Class

End Namespace
