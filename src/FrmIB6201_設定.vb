Option Explicit On
Option Compare Binary

Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Xml.Serialization

''' <summary>
''' 設定 (Shift+F5): lists every line of the layout file INI\IB6201_商品CSV取込.xml for editing.
''' OK writes the file back in Shift_JIS; the main form reads it at its next start.
''' </summary>
Public Class FrmIB6201_設定
    Inherits Form

    Friend WithEvents dgvXml As New DataGridView
    Friend WithEvents btnOK As New Button
    Friend btnCancel As New Button

    Dim mstrXml画面定義_File As String
    ' Held boxed, so the field writes in btnOK_Click land in the value that is serialized.
    Dim mobjXml画面定義 As ValueType
    Dim mserializer As New XmlSerializer(GetType(mFrmIB6201.XmlData))
    Dim mShift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")

    Public Sub New()

        Me.Text = "設定"
        Me.ClientSize = New Size(1000, 560)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.CancelButton = btnCancel

        With dgvXml
            .Name = "dgvXml"
            .Location = New Point(8, 8)
            .Size = New Size(984, 500)
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .RowHeadersVisible = False
            .Columns.Add("colName", "項目")
            .Columns.Add("colLine", "定義")
            .Columns(0).ReadOnly = True
            .Columns(0).Width = 160
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            ' A cleared cell stays an empty line (the printer line is empty by default).
            .Columns(1).DefaultCellStyle.DataSourceNullValue = ""
        End With

        With btnOK
            .Name = "btnOK"
            .Text = "OK"
            .Location = New Point(808, 520)
            .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            .DialogResult = DialogResult.OK
        End With

        With btnCancel
            .Name = "btnCancel"
            .Text = "キャンセル"
            .Location = New Point(904, 520)
            .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            .DialogResult = DialogResult.Cancel
        End With

        Me.Controls.AddRange(New Control() {dgvXml, btnOK, btnCancel})

    End Sub

    ''' <summary>
    ''' Reads the layout file in Shift_JIS and lists each field of XmlData with its line.
    ''' </summary>
    Private Sub FrmIB6201_設定_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        mstrXml画面定義_File = gstrAPL_PATH & "\INI\IB6201_商品CSV取込.xml"

        Dim Sr_READ As New StreamReader(mstrXml画面定義_File, mShift_JIS)
        mobjXml画面定義 = mserializer.Deserialize(Sr_READ)
        Sr_READ.Close()

        For Each fldXml As FieldInfo In GetType(mFrmIB6201.XmlData).GetFields()
            dgvXml.Rows.Add(fldXml.Name, fldXml.GetValue(mobjXml画面定義))
        Next

    End Sub

    ''' <summary>
    ''' Writes the edited lines back to the layout file in Shift_JIS and closes.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click

        For Each rowXml As DataGridViewRow In dgvXml.Rows
            GetType(mFrmIB6201.XmlData).GetField(rowXml.Cells(0).Value).SetValue(mobjXml画面定義, rowXml.Cells(1).Value)
        Next

        Dim Sw_Write As New StreamWriter(mstrXml画面定義_File, False, mShift_JIS)
        mserializer.Serialize(Sw_Write, mobjXml画面定義)
        Sw_Write.Close()

        Me.Close()

    End Sub

End Class
