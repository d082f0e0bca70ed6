Imports System.IO
Imports System.Drawing.Printing
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing

''' <summary>
''' The error list of gdtbDATA (rows whose ERR is not O). gintPrintType 1 previews it in this form,
''' 2 prints it and closes, 3 writes it as a PDF to gobjCommDB.mstrCSV_Write_File_Name and closes.
''' One routine draws every page as an A4 image, for the preview, the printer and the PDF alike.
''' </summary>
Public Class mFrmRptPrint
    Inherits Form

    ' The layout is in 1/100 inch.
    Private Const mintLEFT As Integer = 50
    Private Const mintTOP As Integer = 50
    Private Const mintLINE_H As Integer = 18
    Private Const mintPAGE_LINES As Integer = 50
    ' A4 in 1/100 inch, and the resolution of the page images.
    Private Const mintA4_W As Integer = 827
    Private Const mintA4_H As Integer = 1169
    Private Const mintDPI As Integer = 200

    ' Column widths: 行, 店舗ｺｰﾄﾞ, JANコード, 商品名, ｴﾗｰ場所, エラー内容
    Private ReadOnly mintColW() As Integer = {40, 60, 110, 260, 100, 157}

    ' "MS UI Gothic" does not reach a Japanese font under Mono's libgdiplus; IPAGothic does.
    Private ReadOnly mfntTitle As New Font("IPAGothic", 14, FontStyle.Bold)
    Private ReadOnly mfntBody As New Font("IPAGothic", 9)
    Private ReadOnly mfmtCol As New StringFormat(StringFormatFlags.LineLimit)

    Private WithEvents mDoc As New PrintDocument
    Private WithEvents mPreview As New PrintPreviewControl
    Private WithEvents mbtnClose As New Button
    Private WithEvents mbtnPrev As New Button
    Private WithEvents mbtnNext As New Button

    Private mlstRows As List(Of DataRow)
    Private mintRow As Integer
    Private mintPage As Integer

    Public Sub New()
        Dim pnl As New Panel

        Me.Text = "エラーリスト"
        Me.Font = mfntBody
        Me.Size = New Size(900, 760)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.KeyPreview = True

        mbtnClose.Text = "閉じる(Esc)"
        mbtnPrev.Text = "前頁(PgUp)"
        mbtnNext.Text = "次頁(PgDn)"
        mbtnClose.SetBounds(4, 4, 110, 28)
        mbtnPrev.SetBounds(120, 4, 110, 28)
        mbtnNext.SetBounds(236, 4, 110, 28)
        pnl.Dock = DockStyle.Top
        pnl.Height = 36
        pnl.Controls.AddRange(New Control() {mbtnClose, mbtnPrev, mbtnNext})

        mPreview.Dock = DockStyle.Fill
        mPreview.Zoom = 1
        Me.Controls.Add(mPreview)
        Me.Controls.Add(pnl)
        Me.CancelButton = mbtnClose
    End Sub

    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Text = gHeaderTitle & " エラーリスト"
        mDoc.DocumentName = Me.Text
        If gintPrintType = 1 Then
            mPreview.Document = mDoc
        End If
    End Sub

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Select Case gintPrintType
            Case 1
                ' Draws the pages now, before the form takes the keys: the status dialog that the
                ' preview shows while it draws would otherwise keep them after it hides.
                mPreview.Refresh()
            Case 2
                If gstrPrinterNm <> "" Then
                    mDoc.PrinterSettings.PrinterName = gstrPrinterNm
                ElseIf gobjCommDB.Xml初期設定.Xmlプリンター <> "" Then
                    mDoc.PrinterSettings.PrinterName = gobjCommDB.Xml初期設定.Xmlプリンター
                End If
                mDoc.Print()
                Me.Close()
            Case 3
                subPDF_Write(gobjCommDB.mstrCSV_Write_File_Name)
                Me.Close()
        End Select
    End Sub

    Private Sub mFrmRptPrint_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.PageUp
                mbtnPrev.PerformClick()
            Case Keys.PageDown
                mbtnNext.PerformClick()
        End Select
    End Sub

    Private Sub mbtnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mbtnClose.Click
        Me.Close()
    End Sub

    Private Sub mbtnPrev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mbtnPrev.Click
        If mPreview.StartPage > 0 Then mPreview.StartPage -= 1
    End Sub

    Private Sub mbtnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mbtnNext.Click
        If mPreview.StartPage < mintPage - 1 Then mPreview.StartPage += 1
    End Sub

    ''' <summary>
    ''' The error text of an error code, as the error CSV writes it; an unknown code has none.
    ''' </summary>
    Private Shared Function fncERR内容(ByVal strERR As String) As String
        Select Case strERR
            Case "X" : Return "項目数が足りません。"
            Case "U" : Return "データーがありません。"
            Case "N" : Return "数字ではありません。"
            Case "Z" : Return "０です。"
            Case "B" : Return "長さが大きすぎます。"
            Case "S" : Return "商品マスターエラー。"
            Case "L" : Return "ラベルデータエラー。"
            Case "M" : Return "マスターにありません。"
            Case "D" : Return "日付エラーです。"
        End Select
        Return ""
    End Function

    Private Sub mDoc_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles mDoc.BeginPrint
        mlstRows = New List(Of DataRow)
        For Each NewRow As DataRow In gdtbDATA.Rows
            If CStr(NewRow("ERR")) <> "O" Then
                mlstRows.Add(NewRow)
            End If
        Next
        mintRow = 0
        mintPage = 0
    End Sub

    Private Sub mDoc_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles mDoc.PrintPage
        Dim blnMore As Boolean

        Using bmp As Bitmap = fncPage_Image(blnMore)
            e.Graphics.DrawImage(bmp, 0, 0, mintA4_W, mintA4_H)
        End Using
        e.HasMorePages = blnMore
    End Sub

    ''' <summary>
    ''' The next page as an A4 image; blnMore tells whether rows are left for another page. The
    ''' printer gets the page as an image too: Mono's printer Graphics places text in points but
    ''' lines and images in 1/100 inch.
    ''' </summary>
    Private Function fncPage_Image(ByRef blnMore As Boolean) As Bitmap
        Dim bmp As New Bitmap(mintA4_W * mintDPI \ 100, mintA4_H * mintDPI \ 100)

        ' The bitmap keeps 96 dpi, so its fonts grow with the transform as the units do.
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            g.ScaleTransform(mintDPI / 100, mintDPI / 100)
            blnMore = fncPage_Draw(g)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Draws one page in 1/100 inch: the title, date and page number, the column heads of header
    ''' A, then up to mintPAGE_LINES error rows. Returns True while rows are left.
    ''' </summary>
    Private Function fncPage_Draw(ByVal g As Graphics) As Boolean
        Dim intY As Integer
        Dim intI As Integer
        Dim strCol() As String
        Dim NewRow As DataRow

        mintPage += 1
        g.DrawString(gHeaderTitle & " エラーリスト", mfntTitle, Brushes.Black, mintLEFT, mintTOP)
        g.DrawString(Today.ToString("yyyy/MM/dd") & "   " & mintPage & " 頁", mfntBody, Brushes.Black, mintLEFT + 580, mintTOP + 8)
        intY = mintTOP + 50

        With gudt帳票ヘッダー項目Data(1)
            strCol = New String() {.mstrHeaderNm1, .mstrHeaderNm2, .mstrHeaderNm3, .mstrHeaderNm4, .mstrHeaderNm5, .mstrHeaderNm6}
        End With
        subLine_Draw(g, intY, strCol)
        intY += mintLINE_H
        g.DrawLine(Pens.Black, mintLEFT, intY - 2, mintLEFT + mintColW.Sum, intY - 2)

        For intI = 1 To mintPAGE_LINES
            If mintRow >= mlstRows.Count Then Exit For
            NewRow = mlstRows(mintRow)
            strCol = New String() {Format(NewRow("LINE"), "#0"), CStr(NewRow("zTENPO")), CStr(NewRow("zJAN")),
                                   CStr(NewRow("zNM")), CStr(NewRow("ERRNAME")), fncERR内容(CStr(NewRow("ERR")))}
            subLine_Draw(g, intY, strCol)
            intY += mintLINE_H
            mintRow += 1
        Next

        Return mintRow < mlstRows.Count
    End Function

    ''' <summary>
    ''' One line of six columns; a text longer than its column is cut at the column's edge.
    ''' </summary>
    Private Sub subLine_Draw(ByVal g As Graphics, ByVal intY As Integer, ByVal strCol() As String)
        Dim intX As Integer = mintLEFT
        Dim intI As Integer

        For intI = 0 To strCol.GetUpperBound(0)
            g.DrawString(strCol(intI), mfntBody, Brushes.Black, New RectangleF(intX, intY, mintColW(intI) - 4, mintLINE_H), mfmtCol)
            intX += mintColW(intI)
        Next
    End Sub

    ''' <summary>
    ''' Puts the page images, one a page, into a PDF file.
    ''' </summary>
    Private Sub subPDF_Write(ByVal strFile As String)
        Dim pdf As New PdfDocument
        Dim page As PdfPage
        Dim blnMore As Boolean

        mDoc_BeginPrint(mDoc, Nothing)
        Do
            Using bmp As Bitmap = fncPage_Image(blnMore), ms As New MemoryStream
                bmp.Save(ms, Imaging.ImageFormat.Png)
                ms.Position = 0
                page = pdf.AddPage
                page.Width = XUnit.FromInch(mintA4_W / 100)
                page.Height = XUnit.FromInch(mintA4_H / 100)
                Using xg As XGraphics = XGraphics.FromPdfPage(page)
                    xg.DrawImage(XImage.FromStream(ms), 0, 0, page.Width.Point, page.Height.Point)
                End Using
            End Using
        Loop While blnMore
        pdf.Save(strFile)
    End Sub

End Class
