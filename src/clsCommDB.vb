Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Data.OracleClient
Imports System.Xml.Serialization

Namespace clsCommDB

    ''' <summary>
    ''' 共通クラス: the common settings file (INI\CommDB.xml), the database connection and date,
    ''' messages from MSGMF, the logs, the save-file chooser and the CSV writer.
    ''' </summary>
    Public Class mclsCommDB

#Region "初期設定データ"
        '*** 初期設定Xmlデータ定義 ***
        Public Structure Xml初期設定Data
            Public Xml会社 As Integer
            Public Xml店舗 As Integer
            Public Xml名称 As String
            Public Xml端末 As Integer
            Public Xml端末名称 As String
            Public Xml担当者 As Long
            Public Xml複数起動 As Integer
            Public Xmlオラクル As String
            Public XmlCSV_READ_PATH As String
            Public XmlCSV_READ_PATHLast As String
            Public XmlCSV_READ_Last As Integer
            Public XmlCSV_WRITE_PATH As String
            Public XmlCSV_WRITE_PATHLast As String
            Public XmlCSV_WRITE_Last As Integer
            Public XmlEXCEL_PATH As String
            Public XmlPDF_PATH As String
            Public XmlLOG_PATH As String
            Public XmlLOG As String
            Public Xml端末Level As Integer
            Public Xml担当Level As Integer
            Public XmlメンテMode As Integer
            Public Xml実行チェック As Boolean
            Public XmlSuperPassWord As Integer
            Public XmlPrintNo As Integer
            Public Xml検索 As Integer
            Public Xml処理店舗 As Integer
            Public Xmlプリンター As String
            Public Xml週開始曜日 As Integer
            Public Xml下代表示 As Integer
            Public XmlTotalPage As Integer
        End Structure

        ''' <summary>A field, so that callers can set its members in place before psb共通終了.</summary>
        Public Xml初期設定 As Xml初期設定Data

        Private Const mstrXml初期設定_File As String = "\INI\CommDB.xml"
        Private mShift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
        Private mserializer As New XmlSerializer(GetType(Xml初期設定Data))
#End Region

        Public mstrPATH As String                   'プログラムのフォルダー
        Public mcnnMate As New OracleConnection
        Public mintSYSDATE As Integer               'yyyyMMdd
        Public mintSYSDATE_Time As Integer          'HHmmss
        Public mstrMsg_1 As String

        'ファイル選択 (呼び出し前に設定)
        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        'ファイル選択の結果
        Public mstrCSV_Write_File_Name As String
        ''' <summary>0 chosen, 1 cancelled, 2 the name lacks mstrCSV_Write_Filter_Chk, 9 the chooser failed.</summary>
        Public mintCSV_Write_Status As Integer

#Region "開始・終了"
        ''' <summary>Reads the settings file into Xml初期設定; False when it cannot.</summary>
        Public Function pfc共通開始() As Boolean
            Try
                Using Sr_READ As New StreamReader(mstrPATH & mstrXml初期設定_File, mShift_JIS)
                    Xml初期設定 = mserializer.Deserialize(Sr_READ)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Writes Xml初期設定 back to the settings file.</summary>
        Public Sub psb共通終了()
            Using Sw_Write As New StreamWriter(mstrPATH & mstrXml初期設定_File, False, mShift_JIS)
                mserializer.Serialize(Sw_Write, Xml初期設定)
            End Using
        End Sub
#End Region

#Region "データベース"
        ''' <summary>Opens mcnnMate on Xmlオラクル; False when it cannot.</summary>
        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Reads the database date and time into mintSYSDATE and mintSYSDATE_Time.</summary>
        Public Function pfcGetSysdate() As Boolean
            Dim dtb As New DataTable
            Dim cmd As New OracleCommand("SELECT TO_CHAR(CURRENT_TIMESTAMP, 'YYYYMMDD') AS YMD, " &
                                         "TO_CHAR(CURRENT_TIMESTAMP, 'HH24MISS') AS HMS FROM DUAL", mcnnMate)
            Try
                Call New OracleDataAdapter(cmd).Fill(dtb)
                mintSYSDATE = dtb.Rows(0)("YMD")
                mintSYSDATE_Time = dtb.Rows(0)("HMS")
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Reads the message text into mstrMsg_1; False when MSGMF has no such row.</summary>
        Public Function FncGET_MSG(ByVal intMsgNo As Integer, ByVal intSubNo As Integer) As Boolean
            Dim cmd As New OracleCommand("SELECT MSG FROM MSGMF WHERE MSGNO = :MSGNO AND SUBNO = :SUBNO", mcnnMate)
            cmd.Parameters.AddWithValue("MSGNO", intMsgNo)
            cmd.Parameters.AddWithValue("SUBNO", intSubNo)
            Dim objMsg As Object = cmd.ExecuteScalar()
            If objMsg Is Nothing OrElse IsDBNull(objMsg) Then
                Return False
            End If
            mstrMsg_1 = objMsg
            Return True
        End Function
#End Region

#Region "ログ出力"
        ''' <summary>Appends a time-stamped line to LOG_yyyyMMdd.log when XmlLOG is "1".</summary>
        Public Sub psbログ出力(ByVal strMsg As String)
            If Xml初期設定.XmlLOG = "1" Then
                subログ追記("LOG_", strMsg)
            End If
        End Sub

        ''' <summary>Appends a time-stamped line with the program id to ERR_yyyyMMdd.log.</summary>
        Public Sub psbログ出力ERR_LOG(ByVal strPGMID As String, ByVal strMsg As String)
            subログ追記("ERR_", strPGMID & " " & strMsg)
        End Sub

        Private Sub subログ追記(ByVal strPrefix As String, ByVal strMsg As String)
            Dim strDir As String = Path.Combine(mstrPATH, Xml初期設定.XmlLOG_PATH)
            Directory.CreateDirectory(strDir)
            File.AppendAllText(strDir & "\" & strPrefix & Format(Now, "yyyyMMdd") & ".log",
                               Format(Now, "yyyy/MM/dd HH:mm:ss ") & strMsg & Environment.NewLine, Encoding.Default)
        End Sub
#End Region

#Region "ファイル書出し"
        ''' <summary>
        ''' Shows the save-file chooser set up by the mstrCSV_Write_ fields and sets
        ''' mintCSV_Write_Status; on 0 also mstrCSV_Write_File_Name and mstrCSV_Write_Path.
        ''' </summary>
        Public Function pfcCSV_Write_Main() As Boolean
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    dlg.InitialDirectory = mstrCSV_Write_Path
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                    ElseIf Not dlg.FileName.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
                        mintCSV_Write_Status = 2
                    Else
                        mintCSV_Write_Status = 0
                        mstrCSV_Write_File_Name = dlg.FileName
                        mstrCSV_Write_Path = Path.GetDirectoryName(dlg.FileName)
                    End If
                End Using
            Catch ex As Exception
                mintCSV_Write_Status = 9
            End Try
            Return mintCSV_Write_Status = 0
        End Function

        ''' <summary>
        ''' Writes strData as one line to mstrCSV_Write_File_Name, replacing the file unless
        ''' blnAppend; False (and the error log) when it cannot.
        ''' </summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
            Try
                Using Sw_Write As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Encoding.Default)
                    Sw_Write.WriteLine(strData)
                End Using
                Return True
            Catch ex As Exception
                psbログ出力ERR_LOG(strPGMID, ex.Message)
                Return False
            End Try
        End Function
#End Region

    End Class

End Namespace
