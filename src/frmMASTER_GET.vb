Imports System.Data.OracleClient

Namespace frmMASTER_GET

    ''' <summary>
    ''' Master lookup: lists the company's staff (mintInMaster 14) by code and name; choosing one
    ''' sets mblnOutFlag True and mlngOutCD, cancelling leaves mblnOutFlag False.
    ''' </summary>
    Public Class mfrmMASTER_GET
        Inherits Form

        Public mobjCmn As clsCommDB.mclsCommDB
        ''' <summary>
        ''' The caller sets this connection before showing the form, and Load runs its query on it.
        ''' </summary>
        Public mcnnMate As OracleConnection
        ''' <summary>
        ''' Each range applies only when its flag is True, as an inclusive BETWEEN on CD. With both
        ''' on, only the overlap is listed, so 100–199 and 150–300 list codes 150 to 199.
        ''' </summary>
        Public mblnInCond1_Flag As Boolean
        Public mstrInCond1_Name As String
        Public mlngInCond1_From As Long
        Public mlngInCond1_To As Long
        Public mblnInCond2_Flag As Boolean
        Public mstrInCond2_Name As String
        Public mlngInCond2_From As Long
        Public mlngInCond2_To As Long
        Public mintInMaster As Integer
        Public mintInKaisya As Integer
        ''' <summary>
        ''' Load resets this to False each time it runs, so a reused instance never reports an
        ''' earlier choice. Only the OK path sets it True.
        ''' </summary>
        Public mblnOutFlag As Boolean
        ''' <summary>
        ''' This holds a chosen code only when mblnOutFlag is True. A cancel leaves the earlier
        ''' value in place.
        ''' </summary>
        Public mlngOutCD As Long

        ''' <summary>
        ''' Single selection makes SelectedItems(0) the one choice. HideSelection False keeps the
        ''' row highlighted while a button has the focus.
        ''' </summary>
        Private WithEvents lvwMaster As New ListView With {.Name = "lvwMaster", .View = View.Details,
            .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
        Private WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "OK"}
        ''' <summary>
        ''' Its DialogResult closes the modal form without a handler, and mblnOutFlag stays False.
        ''' </summary>
        Private btnCancel As New Button With {.Name = "btnCancel", .Text = "キャンセル", .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Text = "担当者選択"
            Font = New Font("MS UI Gothic", 12.0!)
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(440, 420)
            lvwMaster.SetBounds(8, 8, 424, 360)
            lvwMaster.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            lvwMaster.Columns.Add("コード", 100, HorizontalAlignment.Right)
            lvwMaster.Columns.Add("名称", 300)
            btnOK.SetBounds(220, 376, 100, 34)
            btnCancel.SetBounds(332, 376, 100, 34)
            btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            btnCancel.Anchor = btnOK.Anchor
            Controls.AddRange(New Control() {lvwMaster, btnOK, btnCancel})
            ' Enter clicks btnOK, which is how Enter chooses the selected row.
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

        Private Sub mfrmMASTER_GET_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            Dim strSQL As String = "SELECT CD, NM FROM TANTO WHERE KAISYA = :KAISYA"
            ' The conditions go in before ORDER BY, which is added last. Each :name here matches a
            ' parameter added below without its colon.
            If mblnInCond1_Flag Then strSQL &= " AND CD BETWEEN :FROM1 AND :TO1"
            If mblnInCond2_Flag Then strSQL &= " AND CD BETWEEN :FROM2 AND :TO2"
            Dim cmd As New OracleCommand(strSQL & " ORDER BY CD", mcnnMate)
            Dim dtb As New DataTable

            mblnOutFlag = False
            cmd.Parameters.AddWithValue("KAISYA", mintInKaisya)
            If mblnInCond1_Flag Then
                cmd.Parameters.AddWithValue("FROM1", mlngInCond1_From)
                cmd.Parameters.AddWithValue("TO1", mlngInCond1_To)
            End If
            If mblnInCond2_Flag Then
                cmd.Parameters.AddWithValue("FROM2", mlngInCond2_From)
                cmd.Parameters.AddWithValue("TO2", mlngInCond2_To)
            End If
            Call New OracleDataAdapter(cmd).Fill(dtb)

            lvwMaster.Items.Clear()
            For Each row As DataRow In dtb.Rows
                lvwMaster.Items.Add(New ListViewItem(New String() {row("CD").ToString, row("NM").ToString}))
            Next
            ' Selecting the first row lets Enter choose at once. With no rows nothing is selected,
            ' and OK does nothing.
            If lvwMaster.Items.Count > 0 Then
                lvwMaster.Items(0).Selected = True
                lvwMaster.Items(0).Focused = True
            End If
            ActiveControl = lvwMaster
        End Sub

        ''' <summary>OK, Enter and a double-click choose the selected row.</summary>
        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click, lvwMaster.DoubleClick
            If lvwMaster.SelectedItems.Count = 0 Then Exit Sub
            ' The item's Text is the first column, the code, so CLng turns it back into the number
            ' shown.
            mlngOutCD = CLng(lvwMaster.SelectedItems(0).Text)
            mblnOutFlag = True
            ' Setting DialogResult closes the modal form and hands OK back to ShowDialog.
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
