<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mFrmIB6201
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CntFP = New cntFkeyPanel.cntFkeyPanel
        Me.lblMemo1 = New System.Windows.Forms.Label
        Me.CntHP = New cntHeadPanel.cntHeadPanel
        Me.lbl処理区分 = New System.Windows.Forms.Label
        Me.txtRead_File = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblRead_Co = New System.Windows.Forms.Label
        Me.lblOK_Co = New System.Windows.Forms.Label
        Me.lblNG_Co = New System.Windows.Forms.Label
        Me.lblSYOHN_Co = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtNG_File = New System.Windows.Forms.TextBox
        Me.lblERR_Memo = New System.Windows.Forms.Label
        Me.txtOK_File = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'CntFP
        '
        Me.CntFP.Location = New System.Drawing.Point(0, 616)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1012, 100)
        Me.CntFP.TabIndex = 0
        Me.CntFP.TabStop = False
        '
        'lblMemo1
        '
        Me.lblMemo1.BackColor = System.Drawing.Color.Transparent
        Me.lblMemo1.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMemo1.ForeColor = System.Drawing.Color.Blue
        Me.lblMemo1.Location = New System.Drawing.Point(8, 592)
        Me.lblMemo1.Name = "lblMemo1"
        Me.lblMemo1.Size = New System.Drawing.Size(996, 24)
        Me.lblMemo1.TabIndex = 0
        Me.lblMemo1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CntHP
        '
        Me.CntHP.Location = New System.Drawing.Point(0, -4)
        Me.CntHP.Name = "CntHP"
        Me.CntHP.Size = New System.Drawing.Size(1012, 96)
        Me.CntHP.TabIndex = 0
        Me.CntHP.TabStop = False
        '
        'lbl処理区分
        '
        Me.lbl処理区分.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lbl処理区分.Font = New System.Drawing.Font("ＭＳ ゴシック", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl処理区分.Location = New System.Drawing.Point(4, 60)
        Me.lbl処理区分.Name = "lbl処理区分"
        Me.lbl処理区分.Size = New System.Drawing.Size(256, 32)
        Me.lbl処理区分.TabIndex = 0
        '
        'txtRead_File
        '
        Me.txtRead_File.AcceptsTab = True
        Me.txtRead_File.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRead_File.Location = New System.Drawing.Point(28, 148)
        Me.txtRead_File.Name = "txtRead_File"
        Me.txtRead_File.ReadOnly = True
        Me.txtRead_File.Size = New System.Drawing.Size(960, 26)
        Me.txtRead_File.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(92, 388)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 28)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "データ件数 : "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(344, 388)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(124, 28)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "正常件数 : "
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(344, 416)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(124, 28)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "エラー件数 : "
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRead_Co
        '
        Me.lblRead_Co.BackColor = System.Drawing.Color.White
        Me.lblRead_Co.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRead_Co.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblRead_Co.ForeColor = System.Drawing.Color.Black
        Me.lblRead_Co.Location = New System.Drawing.Point(216, 388)
        Me.lblRead_Co.Name = "lblRead_Co"
        Me.lblRead_Co.Size = New System.Drawing.Size(124, 28)
        Me.lblRead_Co.TabIndex = 14
        Me.lblRead_Co.Text = "0 "
        Me.lblRead_Co.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblOK_Co
        '
        Me.lblOK_Co.BackColor = System.Drawing.Color.White
        Me.lblOK_Co.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOK_Co.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOK_Co.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblOK_Co.Location = New System.Drawing.Point(468, 388)
        Me.lblOK_Co.Name = "lblOK_Co"
        Me.lblOK_Co.Size = New System.Drawing.Size(124, 28)
        Me.lblOK_Co.TabIndex = 15
        Me.lblOK_Co.Text = "0 "
        Me.lblOK_Co.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblNG_Co
        '
        Me.lblNG_Co.BackColor = System.Drawing.Color.White
        Me.lblNG_Co.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNG_Co.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNG_Co.ForeColor = System.Drawing.Color.Red
        Me.lblNG_Co.Location = New System.Drawing.Point(468, 416)
        Me.lblNG_Co.Name = "lblNG_Co"
        Me.lblNG_Co.Size = New System.Drawing.Size(124, 28)
        Me.lblNG_Co.TabIndex = 16
        Me.lblNG_Co.Text = "0 "
        Me.lblNG_Co.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSYOHN_Co
        '
        Me.lblSYOHN_Co.BackColor = System.Drawing.Color.White
        Me.lblSYOHN_Co.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSYOHN_Co.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSYOHN_Co.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblSYOHN_Co.Location = New System.Drawing.Point(784, 388)
        Me.lblSYOHN_Co.Name = "lblSYOHN_Co"
        Me.lblSYOHN_Co.Size = New System.Drawing.Size(124, 28)
        Me.lblSYOHN_Co.TabIndex = 18
        Me.lblSYOHN_Co.Text = "0 "
        Me.lblSYOHN_Co.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(596, 388)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(188, 28)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "商品ﾏｽﾀｰ登録件数:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(28, 120)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 28)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "読込ファイル :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(28, 212)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(192, 28)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "正常データファイル :"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(28, 276)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(192, 28)
        Me.Label8.TabIndex = 25
        Me.Label8.Text = "エラーデーターファイル :"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNG_File
        '
        Me.txtNG_File.BackColor = System.Drawing.SystemColors.Control
        Me.txtNG_File.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNG_File.ForeColor = System.Drawing.Color.Red
        Me.txtNG_File.Location = New System.Drawing.Point(28, 304)
        Me.txtNG_File.Name = "txtNG_File"
        Me.txtNG_File.ReadOnly = True
        Me.txtNG_File.Size = New System.Drawing.Size(960, 26)
        Me.txtNG_File.TabIndex = 24
        '
        'lblERR_Memo
        '
        Me.lblERR_Memo.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblERR_Memo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblERR_Memo.Location = New System.Drawing.Point(492, 276)
        Me.lblERR_Memo.Name = "lblERR_Memo"
        Me.lblERR_Memo.Size = New System.Drawing.Size(496, 28)
        Me.lblERR_Memo.TabIndex = 26
        Me.lblERR_Memo.Text = "エラーデーターがあります。確認してください。"
        Me.lblERR_Memo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtOK_File
        '
        Me.txtOK_File.BackColor = System.Drawing.SystemColors.Control
        Me.txtOK_File.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOK_File.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtOK_File.Location = New System.Drawing.Point(28, 240)
        Me.txtOK_File.Name = "txtOK_File"
        Me.txtOK_File.ReadOnly = True
        Me.txtOK_File.Size = New System.Drawing.Size(960, 26)
        Me.txtOK_File.TabIndex = 27
        Me.txtOK_File.Text = "aaaaa"
        '
        'mFrmIB6201
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1013, 713)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtOK_File)
        Me.Controls.Add(Me.lblERR_Memo)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtNG_File)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblSYOHN_Co)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblNG_Co)
        Me.Controls.Add(Me.lblOK_Co)
        Me.Controls.Add(Me.lblRead_Co)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtRead_File)
        Me.Controls.Add(Me.lbl処理区分)
        Me.Controls.Add(Me.CntHP)
        Me.Controls.Add(Me.lblMemo1)
        Me.Controls.Add(Me.CntFP)
        Me.KeyPreview = True
        Me.Name = "mFrmIB6201"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "IB6201予約売変CSV取込"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents lblMemo1 As System.Windows.Forms.Label
    Friend WithEvents CntHP As cntHeadPanel.cntHeadPanel
    Friend WithEvents lbl処理区分 As System.Windows.Forms.Label
    Friend WithEvents txtRead_File As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblRead_Co As System.Windows.Forms.Label
    Friend WithEvents lblOK_Co As System.Windows.Forms.Label
    Friend WithEvents lblNG_Co As System.Windows.Forms.Label
    Friend WithEvents lblSYOHN_Co As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtNG_File As System.Windows.Forms.TextBox
    Friend WithEvents lblERR_Memo As System.Windows.Forms.Label
    Friend WithEvents txtOK_File As System.Windows.Forms.TextBox


End Class
