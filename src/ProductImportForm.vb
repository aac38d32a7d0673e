Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ProductImportForm
    Inherits System.Windows.Forms.Form

    Private mblnDBOpen As Boolean       'DBOpenしていればTRUE
    Private mstrCommand As String       'SQL文の格納
    ''' <summary>
    ''' Holds 25 flags, with indexes 0 through 24.
    ''' </summary>
    Private Fkey(24) As Boolean       'ファンクションキーの制御 

    Private mblnChk_Cancel As Boolean   'チェックが負けた時にTRUEになる
    Private mblnERR_On As Boolean       'ERR発生時
    Private mblnFButton_On As Boolean
    ''' <summary>
    ''' Starts as a blank Control so it is never Nothing before a real focus target is stored.
    ''' </summary>
    Private mconCONTROL As Control = New Control                         'フォーカスコントロール名    
    Private mintBumon As Integer
    Private mintHasu As Integer
    ''' <summary>
    ''' This is a separate Label from the designer's lbl処理区分 and is not added to Controls here.
    ''' </summary>
    Private mlbl処理区分 As Label = New System.Windows.Forms.Label

    ''' <summary>
    ''' Starts as Nothing, so code must assign it before reading any of its members, or a
    ''' NullReferenceException is thrown.
    ''' </summary>
    Public mXml画面定義 As XmlData = Nothing

#Region "XML Data"
    Public mstr画面定義_File As String = "\INI\QM1272_商品取込Z215QMAX.xml"            '読み込み XMLファイル名(XMLのデータ定義)
    ''' <summary>
    ''' Has no initializer and stays Nothing until code assigns it.
    ''' </summary>
    Public mstrXml画面定義_File As String                                   'サーバー上のXMLのファイル名


    ''' <summary>
    ''' Created when the form is constructed. GetEncoding throws if the name is not recognised, so
    ''' that failure stops form creation.
    ''' </summary>
    Public Shift_JIS As System.Text.Encoding = _
       System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Built at construction for the XmlData type; the XmlSerializer constructor throws if XmlData
    ''' cannot be mapped to XML, and that failure stops form creation.
    ''' </summary>
    Public serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
#End Region

    ''' <summary>
    ''' VB runs the field initializers (encoding, serializer, blank focus control and spare label)
    ''' before this body, so designer controls are still Nothing while those initializers run.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is only released when disposing is True, meaning an explicit Dispose rather
        ' than finalization; InitializeComponent never assigns it, so it stays Nothing and the
        ' guard skips the call.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs whether or not disposing is True, and it releases the form's handle
        ' and the controls added to Controls.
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
        Me.CntHP = New cntHaedPanel.cntHeadPanel
        Me.lbl処理区分 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblTenpo = New System.Windows.Forms.Label
        Me.lblTenpoNM = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkUPDATE = New System.Windows.Forms.CheckBox
        Me.chkNEW = New System.Windows.Forms.CheckBox
        Me.lblRead_Co = New System.Windows.Forms.Label
        Me.lblOK_Co = New System.Windows.Forms.Label
        Me.lblNG_Co = New System.Windows.Forms.Label
        Me.lblSyori_Co = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblTouroku_Co = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtOK_File = New System.Windows.Forms.TextBox
        Me.lblERR_Memo = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtNG_File = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtRead_File = New System.Windows.Forms.TextBox
        Me.GroupBox1.SuspendLayout()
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
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(96, 312)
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
        Me.Label3.Location = New System.Drawing.Point(384, 312)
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
        Me.Label4.Location = New System.Drawing.Point(384, 340)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(124, 28)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "エラー件数 : "
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTenpo
        '
        Me.lblTenpo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTenpo.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTenpo.Location = New System.Drawing.Point(100, 392)
        Me.lblTenpo.Name = "lblTenpo"
        Me.lblTenpo.Size = New System.Drawing.Size(124, 28)
        Me.lblTenpo.TabIndex = 9
        Me.lblTenpo.Text = "対象店舗 : "
        Me.lblTenpo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTenpoNM
        '
        Me.lblTenpoNM.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblTenpoNM.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTenpoNM.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTenpoNM.Location = New System.Drawing.Point(224, 392)
        Me.lblTenpoNM.Name = "lblTenpoNM"
        Me.lblTenpoNM.Size = New System.Drawing.Size(628, 100)
        Me.lblTenpoNM.TabIndex = 10
        Me.lblTenpoNM.Text = "対象店舗"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkUPDATE)
        Me.GroupBox1.Controls.Add(Me.chkNEW)
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(92, 512)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(756, 68)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "　更新条件"
        '
        'chkUPDATE
        '
        Me.chkUPDATE.AutoSize = True
        Me.chkUPDATE.Location = New System.Drawing.Point(448, 24)
        Me.chkUPDATE.Name = "chkUPDATE"
        Me.chkUPDATE.Size = New System.Drawing.Size(270, 23)
        Me.chkUPDATE.TabIndex = 1
        Me.chkUPDATE.Text = " 　変更のデーターを対象とします"
        Me.chkUPDATE.UseVisualStyleBackColor = True
        '
        'chkNEW
        '
        Me.chkNEW.AutoSize = True
        Me.chkNEW.Location = New System.Drawing.Point(132, 24)
        Me.chkNEW.Name = "chkNEW"
        Me.chkNEW.Size = New System.Drawing.Size(270, 23)
        Me.chkNEW.TabIndex = 0
        Me.chkNEW.Text = " 　新規のデーターを対象とします"
        Me.chkNEW.UseVisualStyleBackColor = True
        '
        'lblRead_Co
        '
        Me.lblRead_Co.BackColor = System.Drawing.Color.White
        Me.lblRead_Co.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRead_Co.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblRead_Co.ForeColor = System.Drawing.Color.Black
        Me.lblRead_Co.Location = New System.Drawing.Point(220, 312)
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
        Me.lblOK_Co.Location = New System.Drawing.Point(508, 312)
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
        Me.lblNG_Co.Location = New System.Drawing.Point(508, 340)
        Me.lblNG_Co.Name = "lblNG_Co"
        Me.lblNG_Co.Size = New System.Drawing.Size(124, 28)
        Me.lblNG_Co.TabIndex = 16
        Me.lblNG_Co.Text = "0 "
        Me.lblNG_Co.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSyori_Co
        '
        Me.lblSyori_Co.BackColor = System.Drawing.Color.White
        Me.lblSyori_Co.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSyori_Co.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSyori_Co.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblSyori_Co.Location = New System.Drawing.Point(796, 312)
        Me.lblSyori_Co.Name = "lblSyori_Co"
        Me.lblSyori_Co.Size = New System.Drawing.Size(124, 28)
        Me.lblSyori_Co.TabIndex = 18
        Me.lblSyori_Co.Text = "0 "
        Me.lblSyori_Co.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(672, 312)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(124, 28)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "処理件数 : "
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTouroku_Co
        '
        Me.lblTouroku_Co.BackColor = System.Drawing.Color.White
        Me.lblTouroku_Co.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTouroku_Co.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTouroku_Co.ForeColor = System.Drawing.Color.Blue
        Me.lblTouroku_Co.Location = New System.Drawing.Point(796, 340)
        Me.lblTouroku_Co.Name = "lblTouroku_Co"
        Me.lblTouroku_Co.Size = New System.Drawing.Size(124, 28)
        Me.lblTouroku_Co.TabIndex = 21
        Me.lblTouroku_Co.Text = "0 "
        Me.lblTouroku_Co.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(672, 340)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(124, 28)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "登録件数 : "
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtOK_File
        '
        Me.txtOK_File.BackColor = System.Drawing.SystemColors.Control
        Me.txtOK_File.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOK_File.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtOK_File.Location = New System.Drawing.Point(28, 188)
        Me.txtOK_File.Name = "txtOK_File"
        Me.txtOK_File.ReadOnly = True
        Me.txtOK_File.Size = New System.Drawing.Size(960, 26)
        Me.txtOK_File.TabIndex = 34
        Me.txtOK_File.Text = "aaaaa"
        '
        'lblERR_Memo
        '
        Me.lblERR_Memo.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblERR_Memo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblERR_Memo.Location = New System.Drawing.Point(492, 220)
        Me.lblERR_Memo.Name = "lblERR_Memo"
        Me.lblERR_Memo.Size = New System.Drawing.Size(496, 28)
        Me.lblERR_Memo.TabIndex = 33
        Me.lblERR_Memo.Text = "エラーデーターがあります。確認してください。"
        Me.lblERR_Memo.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(28, 220)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(192, 28)
        Me.Label8.TabIndex = 32
        Me.Label8.Text = "エラーファイル :"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNG_File
        '
        Me.txtNG_File.BackColor = System.Drawing.SystemColors.Control
        Me.txtNG_File.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNG_File.ForeColor = System.Drawing.Color.Red
        Me.txtNG_File.Location = New System.Drawing.Point(28, 248)
        Me.txtNG_File.Name = "txtNG_File"
        Me.txtNG_File.ReadOnly = True
        Me.txtNG_File.Size = New System.Drawing.Size(960, 26)
        Me.txtNG_File.TabIndex = 31
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(28, 160)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(192, 28)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "バックアップファイル :"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(28, 100)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 28)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "取込ファイル :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRead_File
        '
        Me.txtRead_File.AcceptsTab = True
        Me.txtRead_File.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRead_File.Location = New System.Drawing.Point(28, 128)
        Me.txtRead_File.Name = "txtRead_File"
        Me.txtRead_File.ReadOnly = True
        Me.txtRead_File.Size = New System.Drawing.Size(960, 26)
        Me.txtRead_File.TabIndex = 28
        '
        'ProductImportForm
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
        Me.Controls.Add(Me.txtRead_File)
        Me.Controls.Add(Me.lblTouroku_Co)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblSyori_Co)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblNG_Co)
        Me.Controls.Add(Me.lblOK_Co)
        Me.Controls.Add(Me.lblRead_Co)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblTenpoNM)
        Me.Controls.Add(Me.lblTenpo)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lbl処理区分)
        Me.Controls.Add(Me.CntHP)
        Me.Controls.Add(Me.lblMemo1)
        Me.Controls.Add(Me.CntFP)
        Me.KeyPreview = True
        Me.Name = "mFrmQM1272"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "QM1272商品CSV取込"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Each field is declared WithEvents, so handlers with Handles clauses attach to whatever
    ''' control the field currently holds, and assigning a new control moves those handlers to it.
    ''' </summary>
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents lblMemo1 As System.Windows.Forms.Label
    Friend WithEvents CntHP As cntHaedPanel.cntHeadPanel
    Friend WithEvents lbl処理区分 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblTenpo As System.Windows.Forms.Label
    Friend WithEvents lblTenpoNM As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' chkUPDATE and chkNEW are separate check boxes in GroupBox1, which does not make them
    ''' exclusive, so both, one or neither can be checked.
    ''' </summary>
    Friend WithEvents chkUPDATE As System.Windows.Forms.CheckBox
    Friend WithEvents chkNEW As System.Windows.Forms.CheckBox
    Friend WithEvents lblRead_Co As System.Windows.Forms.Label
    Friend WithEvents lblOK_Co As System.Windows.Forms.Label
    Friend WithEvents lblNG_Co As System.Windows.Forms.Label
    Friend WithEvents lblSyori_Co As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblTouroku_Co As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtOK_File As System.Windows.Forms.TextBox
    Friend WithEvents lblERR_Memo As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtNG_File As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtRead_File As System.Windows.Forms.TextBox

End Class
