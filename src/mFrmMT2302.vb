' Builds a store-by-department purchase detail report. On load it wires shared database objects,
' reads (or creates) an XML screen-definition file that drives the shared range-entry form, and
' defines the in-memory result table gdtbMain. On Shown it configures that range form and shows it
' modally. The range form then calls gFrmプリント範囲_Out with a function-key number, which validates
' input, runs the extraction and hands the result to preview, print, PDF or CSV. Extraction runs
' the shared aggregation form twice: once for the chosen period (type 1) and once for the same
' period a year earlier (type 2). Each returned row is folded into gdtbMain by store and
' department, plus an all-store row keyed 99999. Steps pass state through module-level globals
' such as gdtbMain, gItemData, gintRbnFlag2, mRow and mstrData, so the order of calls matters.
Option Strict Off
Option Explicit On

Imports NnsTextBox
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization


Public Class mFrmMT2302

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

#Region "メイン処理"
    ''' <summary>
    ''' Runs this form as the application's main form. Its own window only hosts the modal range
    ''' dialog opened in Shown, and it closes itself once that dialog returns.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(New mFrmMT2302)

    End Sub
#End Region

#Region "グローバル変数"
    ''' <summary>
    ''' Set True in Load only when Load itself opened the connection. FormClosed reads it to decide
    ''' whether to close that connection.
    ''' </summary>
    Private mblnDBOpen As Boolean '' <--Boolean:OFF(2014.01.01)
    ''' <summary>
    ''' Relative path that subXml_画面定義_Read appends to the startup folder. Shown also passes it to
    ''' the range form.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\MT2302_部門仕入詳細表.xml"
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' Used both to read and to write the definition XML, so a definition file saved in another
    ''' encoding will not read back as written.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Deserialized screen definition. Each field holds one comma-separated record whose element 0
    ''' is a placeholder that the converters skip.
    ''' </summary>
    Public mXml画面定義 As XmlData = New XmlData
    Private serializer As XmlSerializer = New XmlSerializer(GetType(XmlData))


    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0


    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer

    ''' <summary>
    ''' Raw command-line arguments captured in Load. subXml_to_項目Data later splits them on commas
    ''' into gudtCommandData.
    ''' </summary>
    Private mstrCommand As String
    ''' <summary>
    ''' Current row of the CSV loop. It is shared with sub日次CSVﾃﾞｰﾀ設定, which reads its amount
    ''' columns.
    ''' </summary>
    Private mRow As DataRow
    ''' <summary>
    ''' CSV line under construction. fncCSV_Write_Item writes the key columns and sub日次CSVﾃﾞｰﾀ設定
    ''' appends the amount columns before the line is written.
    ''' </summary>
    Private mstrData As String

#End Region

    ''' <summary>
    ''' Public string fields so XmlSerializer writes each one as an element. The layout of every
    ''' record is shown by the defaults in subXML_NoFile.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure

    ''' <summary>
    ''' Writes the operator number back as five digits (e.g. 42 becomes "00042"), the operator
    ''' level, and the last CSV folder into the shared settings before the common end routine runs.
    ''' It then drops the shared objects.
    ''' </summary>
    Private Sub mFrmMT2302_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")

        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了()

        ' A connection that was already open when Load ran is left open for its owner. Only one
        ' opened here is closed.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjDbnri = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjRegmf = Nothing
        gobjSystm = Nothing
        gobjClass = Nothing

        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing


    End Sub

    ''' <summary>
    ''' Order matters here: the common start routine and connection come first, then every helper
    ''' gets the same connection and common object, and only then are system data and the definition
    ''' loaded.
    ''' </summary>
    Private Sub mFrmMT2302_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = System.Windows.Forms.Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' End stops the process at once, so FormClosed and its settings write-back do not run on
        ' this path.
        If gobjCommDB.pfc共通開始() = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' An open connection found in mcnnMate is reused and mblnDBOpen stays False. Otherwise the
        ' common object opens one and it is copied into mcnnMate for later forms.
        If mcnnMate.State = ConnectionState.Closed Then
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' All helper objects and sub-forms share this one connection. These assignments must
        ' precede any call on them, such as fncシステム_get below.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjDbnri.mcnnMate = gobjCommDB.mcnnMate
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate
        gobjClass.mcnnMate = gobjCommDB.mcnnMate
        gobjRegmf.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate


        gobjTenpo.mobjcommDB = gobjCommDB
        gobjDbnri.mobjcommDB = gobjCommDB
        gobjBunri.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjRegmf.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjKmf.mobjcommDB = gobjCommDB
        gobjClass.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB


        ' Takes the start date and time from the common object after pfcGetSysdate fills them.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' Copies the loaded initial settings into globals that the rest of this form and the
        ' shared forms read.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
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
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage

        ' Must be captured before subXml_画面定義_Read, because the definition conversion parses it
        ' into gudtCommandData.
        mstrCommand = Command()

        Call subXml_画面定義_Read()
        ' A failed definition read closes the form from inside subXml_画面定義_Read. This check stops
        ' further setup on a disposed form.
        If Me.IsDisposed Then Exit Sub
        'システムテーブル情報
        gobjSystm.subシステム_Clear_All()
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME


        'メインデータテーブル作成
        Call subMainDataTable_Set()

    End Sub

    ''' <summary>
    ''' Raised by the range form once it is shown. When the processing store is not 99999 the store
    ''' is fixed, so item 1 (store) gets ToTxtFlag 0 and the year-month From text is selected for
    ''' immediate typing.
    ''' </summary>
    Private Sub gFrmプリント範囲_ShownGo() '2012/08/09 Add

        If gintIni処理店舗 <> 99999 Then
            gFrmプリント範囲.gudt項目Data(1).mintToTxtFlag = 0
            gFrmプリント範囲.txt年月From.SelectAll()
        End If

    End Sub

    ''' <summary>
    ''' Hands the definition arrays to the range form, builds its header and function-key panels,
    ''' sets default checkboxes and radios, and applies the command line. It then blocks in
    ''' ShowDialog until the range form closes, and finally closes this host form.
    ''' </summary>
    Private Sub mFrmMT2302_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Dim lngIndex As Integer
        If Me.IsDisposed Then Exit Sub

        With gFrmプリント範囲

            ' Handlers are attached before ShowDialog, so key presses inside the dialog call back
            ' into this form while this method is still waiting on ShowDialog.
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out    '---ADD 2009/01/06 
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo   '--ADD 2012/08/09

            .mstr画面定義_File = mstr画面定義_File

            ' Each field is re-pointed to the global array itself after the ReDim. The range form
            ' and this form therefore work on the same array instance, and changes on either side
            ' are seen by both.
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data
            ' The title comes from Memo1 of item 0. With the default definition, "部 門 別 仕 入 詳 細 表"
            ' becomes window text gstrPGMID plus "部門別仕入詳細表" once full-width and half-width spaces
            ' are removed.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd

            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            .CntHP.mcntHP_Init()

            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrName
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

            ' Header slot 11 shows the printer only when the definition names one, so an empty
            ' Xmlプリンター leaves that slot as initialised.
            If Len(mXml画面定義.Xmlプリンター.Trim()) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            .CntFP.mcntFP_Init()

            '★処理制御
            .CntFP.mcntFPintF_FUNC(0) = True
            ' Indexes 1 to 12 carry the labels F1 to F12. Indexes 13 and 17 carry the labels "F1 "
            ' and "F5 " for a second set, and 17 opens the settings dialog in gFrmプリント範囲_Out.
            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = System.Drawing.Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black
            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = System.Drawing.Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red
            '★実行処理
            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ
            '★項目制御
            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black
            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black

            ' Copies the enabled flags of all 24 panel slots into the range form's Fkey array
            ' before drawing the panel.
            For lngIndex = 1 To 24
                .Fkey(lngIndex) = .CntFP.mcntFPintF_FUNC(lngIndex)
            Next

            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False

            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' After drawing, these keys are forced on regardless of the panel flags above; 3, 13
            ' and 17 were False there.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(13) = True
            .Fkey(17) = True

            .subFkey_Function()

            ' Default store checkboxes. With processing store 99999 both individual-store and
            ' store-total are checked; otherwise only individual-store is checked.
            If gintIni処理店舗 = 99999 Then
                .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
                .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = True
            Else
                .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
                .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = False
            End If

            ' Default option 1 of radio group 1 (部門別 in the default definition).
            .gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True

            ' Runs after the defaults so a command-line period choice overrides them.
            Call subCommand_処理()

            .ShowDialog()
            ' Mono ignores Close on a disabled form, and this host is disabled by its designer.
            Me.Enabled = True
            Me.Close()

        End With

    End Sub

    ''' <summary>
    ''' Chooses the period option of radio group 2 from the first command argument, only when that
    ''' group's flag is 1. For example, argument "3" checks option 3 (月次 in the default definition).
    ''' A missing, non-numeric or zero argument, or a value outside 1 to 6, checks option 6 (期間指定).
    ''' </summary>
    Private Sub subCommand_処理()

        Dim intI As Integer

        With gFrmプリント範囲

            ''ラジオボックス処理
            intI = 2

            If .gudtラジオボックス項目Data(intI).mintFlag = 1 Then
                ' Comparing a String with Nothing by = treats Nothing as "", so an empty first
                ' argument also takes this branch.
                If gudtCommandData(1).mstrCommand = Nothing Then
                    .gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
                ElseIf IsNumeric(gudtCommandData(1).mstrCommand) = False Then
                    .gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
                ElseIf CInt(gudtCommandData(1).mstrCommand) = 0 Then
                    .gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
                Else

                    Select Case CInt(gudtCommandData(1).mstrCommand)
                        Case 1
                            .gudtラジオボックス項目Data(intI).mblnchkNm1_Chk = True
                        Case 2
                            .gudtラジオボックス項目Data(intI).mblnchkNm2_Chk = True
                        Case 3
                            .gudtラジオボックス項目Data(intI).mblnchkNm3_Chk = True
                        Case 4
                            .gudtラジオボックス項目Data(intI).mblnchkNm4_Chk = True
                        Case 5
                            .gudtラジオボックス項目Data(intI).mblnchkNm5_Chk = True
                        Case 6
                            .gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
                        Case Else
                            .gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
                    End Select
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Reads the definition from the startup folder when it exists, otherwise writes the defaults
    ''' to disk. Either way it converts the records into the item, checkbox, radio and header
    ''' arrays.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If File.Exists(mstrXml画面定義_File) = True Then

            Dim objStreamReader As StreamReader = Nothing

            Try
                objStreamReader = New StreamReader(mstrXml画面定義_File, Shift_JIS)
                ' Option Strict Off lets the Object returned by Deserialize be assigned to the
                ' XmlData field without an explicit cast.
                mXml画面定義 = serializer.Deserialize(objStreamReader)
                objStreamReader.Close()

                ' Conversion sits inside the Try, so a malformed record (e.g. a non-numeric Flag,
                ' or too few commas) also ends in the Catch and closes the form.
                Call subXml_to_項目Data()

            Catch ex As Exception

                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                If Not objStreamReader Is Nothing Then objStreamReader.Close()
                ' A file that cannot be opened or read shows message 90 and closes the form instead
                ' of falling back to defaults. Mono ignores Close on a disabled form.
                Me.Enabled = True
                Me.Close()
            End Try

        Else

            ' Defaults are saved first so the next run finds a file. The same in-memory values are
            ' then converted.
            Call subXML_NoFile()
            Call subXml_to_項目Data()
        End If
    End Sub

    ''' <summary>
    ''' Fills every record with built-in defaults and saves them. Item records follow the column
    ''' names in Xml名称 (Name, Flag, Key, PosX, PosY, Index, TabStop, Home, Order, Note,
    ''' NoteContents, ToTxtFlag, InitFrom, InitTo, NnsMaxByte, CopyFlag, Memo1, Memo2 at elements 1
    ''' to 18). For example, the store record yields Flag 1, Key 3, position 270,124, range 0 to
    ''' 99999 and 5 bytes.
    ''' </summary>
    Private Sub subXML_NoFile()

        ' Xml名称 is a column legend only. subXml_to_項目Data starts converting from Xmlタイトル.
        Me.mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        Me.mXml画面定義.Xmlタイトル = "Dummy,           ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,部 門 別 仕 入 詳 細 表                                    ,                  ,"
        Me.mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0270,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        Me.mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0001,000,0270,0176,0002,0001,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000007,00000000,年月を設定してください。                                   ,                  ," '2012/08/09 Modify
        Me.mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0001,001,0270,0202,0003,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000099999999,0000000010,00000000,日付を設定してください。                                   ,                  ," '2012/08/09 Modify

        Me.mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0001,004,0270,0234,0004,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        Me.mXml画面定義.Xml分類 = "Dummy,分類*:         ,0001,005,0270,0286,0005,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        Me.mXml画面定義.Xml部門 = "Dummy,部門*:         ,0001,006,0270,0336,0006,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"

        Me.mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0270,0386,0000,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        Me.mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0000,008,0270,0442,0000,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"

        Me.mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0270,0498,0000,0001,0101,00001,0000,商品　　              ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        Me.mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0270,0554,0000,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"

        Me.mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0270,0234,0000,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        Me.mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0270,0498,0000,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        Me.mXml画面定義.Xml委託 = "Dummy,委託   :     　,0000,019,0270,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
        Me.mXml画面定義.Xmlレポート = "Dummy,レポート : ,0000,015,0270,0582,0000,0001,0999,00001,0000,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        Me.mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0480,0000,0001,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

        ' Checkbox and radio records hold the use label, Flag, group caption, X, Y, width and
        ' height (elements 0 to 6). Six blocks of (enabled 1/0, X, Y, caption) then fill elements
        ' 7 to 30.
        Me.mXml画面定義.Xmlチェック1 = "Use     ,1,プリント店舗,270,410,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        Me.mXml画面定義.Xmlチェック2 = "使用禁止,0,プリント店舗,192,400,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"

        Me.mXml画面定義.Xmlラジオ1 = "　Use     ,1,プリント明細,270,480,590,062,1,152,024,部門別  ,1,388,024,分類別  ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        Me.mXml画面定義.Xmlラジオ2 = "　Use     ,1,期間指定    ,030,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定,"
        Me.mXml画面定義.Xmlラジオ3 = "　使用禁止,0,集計順位    ,820,340,190,240,1,040,030,商品番号  ,1,040,070,日次数量  ,1,040,110,日次金額  ,1,040,150,月次数量  ,1,040,190,月次金額  ,0,060,240,NotUse  ,,,"

        ' Header records map elements 1 to 30 to header names 1 to 30. Each must split into at
        ' least 31 elements, which the trailing commas provide.
        Me.mXml画面定義.Xml帳票ヘッダーA = "Dummy,部門,仕入数量,数量合計,仕入原価,原価合計,仕入売価,売価合計,部門名称,返品数量,前年比,返品原価,値引,前年比,予算対比,返品売価,売価変更,前年比,,,,,,,,,,,,,,,"
        Me.mXml画面定義.Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        Me.mXml画面定義.Xml帳票ヘッダーC = "Dummy,商品,商品名称,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,"
        Me.mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' An empty printer name leaves header slot 11 untouched in Shown and sets gstrPrinterNm to
        ' "".
        Me.mXml画面定義.Xmlプリンター = ""

        ' Overwrites any existing file (append False) using Shift_JIS, matching the encoding used
        ' when reading.
        Dim sw As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(sw, Me.mXml画面定義)
        sw.Close()

    End Sub

    ''' <summary>
    ''' Converts each record into a fixed slot. Items 0 to 15 are title, store, year-month, date,
    ''' 大分類, 分類, 部門, 仕入先, メーカー, 商品, 得意先, 担当者, クラス, 委託, レポート and レジ. Other methods address slots by
    ''' these numbers, so the order here must not change.
    ''' </summary>
    Private Sub subXml_to_項目Data()

        Dim strData() As String

        ' sub各項目定義変換処理 then sets mintHome from the title record's Home column, so that column
        ' decides the final value of item 0.
        gudt項目Data(0).mintHome = 14

        strData = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(strData, 0)

        strData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xml年月, ",") '2012/08/09 Modify
        Call sub各項目定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xml日付, ",") '2012/08/09 Modify
        Call sub各項目定義変換処理(strData, 3)


        strData = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strData, 4)
        strData = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strData, 5)
        strData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strData, 6)

        strData = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strData, 7)
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strData, 8)

        strData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strData, 9)
        strData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strData, 10)

        strData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strData, 11)
        strData = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strData, 12)

        strData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strData, 13)
        strData = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strData, 14)
        strData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strData, 15)

        strData = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 3)
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 4)

        ' Printer name for the report form, taken from the definition as read.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' Splitting an empty command line gives one empty element, so slot 1 becomes "" and
        ' subCommand_処理 falls back to option 6.
        strData = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub

    ''' <summary>
    ''' Maps the first five comma-separated arguments to command slots 1 to 5 and ignores any
    ''' further ones. For example, "3,abc" sets slot 1 to "3" and slot 2 to "abc".
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

        Dim i As Integer

        For i = 0 To strData.GetUpperBound(0)

            Select Case i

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

    ''' <summary>
    ''' Copies elements 1 to 30 into header names 1 to 30. An array shorter than 31 elements raises
    ''' IndexOutOfRange.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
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
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With

    End Sub

    ''' <summary>
    ''' Element 1 goes through CInt and the enabled flags through CBool, so "1" becomes 1 and True,
    ''' and "0" becomes 0 and False. Positions and sizes such as "062" are converted implicitly
    ''' under Option Strict Off, giving 62.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudtチェックボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10)
            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14)
            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18)
            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22)
            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26)
            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30)
        End With

    End Sub

    ''' <summary>
    ''' Same element layout as the checkbox converter. For radio group 2, element 1 is the mintFlag
    ''' that subCommand_処理 tests for 1.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudtラジオボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10)
            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14)
            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18)
            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22)
            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26)
            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30)
        End With

    End Sub

    ''' <summary>
    ''' CInt and CLng accept leading zeros, so "0270" becomes 270 and "0000000099999" becomes 99999.
    ''' Name, note and memo text keep their padding spaces, which is why Shown trims Memo1 of the
    ''' title.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudt項目Data(intI)
            .mstrName = strData(1)
            .mintFlag = CInt(strData(2))
            .mintKey = CInt(strData(3))
            .mintPosX = CInt(strData(4))
            .mintPosY = CInt(strData(5))
            .mintIndex = CInt(strData(6))
            .mintTabStop = CInt(strData(7))
            .mintHome = CInt(strData(8))
            .mintOrder = CInt(strData(9))
            .mintNoteFlag = CInt(strData(10))
            .mstrNoteContents = strData(11)
            .mintToTxtFlag = CInt(strData(12))
            .mlngInitFrom = CLng(strData(13))
            .mlngInitTo = CLng(strData(14))
            .mintNnsMaxByte = CInt(strData(15))
            .mintCopyFlag = CInt(strData(16))
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)
        End With

    End Sub

    ''' <summary>
    ''' Shows message 26, sets the dialog title, folder and file name, then asks the common object
    ''' for a save target. Status 0 writes the first line, the column titles and one line per row.
    ''' Only a complete success shows message 27 and remembers the folder. Statuses 1, 2 and others
    ''' show messages 21, 22 and 20. The file name is the title without spaces, "_", gstrPGMID and
    ''' ".csv".
    ''' </summary>
    Private Sub subＣＳＶ書出処理()

        Dim intReturn_Flg As Integer

        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' Setting 1 starts the dialog in the last folder written; any other value starts it in the
        ' configured CSV folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        gobjCommDB.pfcCSV_Write_Main()
        intReturn_Flg = gobjCommDB.mintCSV_Write_Status

        Select Case intReturn_Flg
            Case 0
                If fncCSV_Write_Head() = True Then

                    If fncCSV_Write_Item() = True Then

                        With gobjCommDB
                            If .FncGET_MSG(27, 27) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        ' The remembered folder is written back to the settings in FormClosed.
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If
            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 2
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        End Select

    End Sub

    ''' <summary>
    ''' The first line is the title plus the period chosen in gintRbnFlag2 (1 日次, 2 週, 3 月次, 4 4半期,
    ''' 5 年次, 6 期間). With no period radio checked the flag is 0 and the line is empty. The second
    ''' argument of pfcCSV_Write_Item is False only for this first line and True for every later
    ''' one.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean

        Dim strOUTPUT_DATA As String = ""

        Select Case gintRbnFlag2


            Case 1
                strOUTPUT_DATA = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(日次)(" & gstrPGMID & ")" & vbNewLine

            Case 2
                strOUTPUT_DATA = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(週)(" & gstrPGMID & ")" & vbNewLine

            Case 3
                strOUTPUT_DATA = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(月次)(" & gstrPGMID & ")" & vbNewLine

            Case 4
                strOUTPUT_DATA = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(4半期)(" & gstrPGMID & ")" & vbNewLine

            Case 5
                strOUTPUT_DATA = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(年次)(" & gstrPGMID & ")" & vbNewLine

            Case 6
                strOUTPUT_DATA = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(期間)(" & gstrPGMID & ")" & vbNewLine
        End Select

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strOUTPUT_DATA) = True Then
            If fncCSV_Write_Title() = True Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False

        End If

    End Function

    ''' <summary>
    ''' Column titles must match the order that sub日次CSVﾃﾞｰﾀ設定 writes. With gintIni下代表示 = 0 only the
    ''' two cost ratios appear, giving 19 columns; otherwise four cost amounts are added, giving 23.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean

        Dim strOUTPUT_DATA As String = ""

        strOUTPUT_DATA = "店舗,店舗名称,大分類,大分類名称,分類,分類名称,部門,部門名称,"
        strOUTPUT_DATA = strOUTPUT_DATA & "仕入数量,返品数量,数量合計,前年比＿数量,"
        If gintIni下代表示 = 0 Then
            strOUTPUT_DATA = strOUTPUT_DATA & "前年比＿原価,予算対比＿原価,"
        Else
            strOUTPUT_DATA = strOUTPUT_DATA & "仕入原価,返品原価,値引,原価合計,前年比＿原価,予算対比＿原価,"
        End If

        strOUTPUT_DATA = strOUTPUT_DATA & "仕入売価,返品売価,売価変更,売価合計,前年比＿売価"
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strOUTPUT_DATA) = True Then
            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Title = False
        End If

    End Function

    ''' <summary>
    ''' Sets the progress maximum to the row count and advances it once per row. Each line gets
    ''' store, 大分類, 分類 and 部門 codes with names, then the amount columns. The loop stops at the first
    ''' failed write and returns False.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean

        Dim intColumnCnt As Integer

        intColumnCnt = gdtbMain.Columns.Count '◆項目数を取得

        Dim intRCount As Integer = 0

        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count '◆最大数を取得

        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRCount

        fncCSV_Write_Item = True

        For Each mRow In gdtbMain.Rows

            intRCount = intRCount + 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRCount

            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            mstrData = ""

            ' Store 99999 rows are the all-store totals built in subRowData_Syori. They get an
            ' empty code and the label 店舗合計 instead of a name lookup.
            If CInt(mRow.Item("TENPO")) = 99999 Then
                mstrData = mstrData & "" & ","
                mstrData = mstrData & "店舗合計"   '店舗合計
                mstrData = mstrData & ","
            Else
                mstrData = mstrData & mRow.Item("TENPO").ToString() & ","
                mstrData = mstrData & gFnc店舗名称取得(CInt(mRow.Item("TENPO"))) & ","
            End If

            mstrData = mstrData & mRow.Item("DBNRI").ToString() & ","
            mstrData = mstrData & gFnc大分類名称取得(CInt(mRow.Item("DBNRI"))) & ","

            mstrData = mstrData & mRow.Item("BUNRI").ToString() & ","      '分類
            mstrData = mstrData & gFnc分類名称取得(CInt(mRow.Item("BUNRI"))) & ","       '分類名称

            mstrData = mstrData & mRow.Item("BUMON").ToString() & ","
            mstrData = mstrData & gFnc部門名称取得(CInt(mRow.Item("BUMON"))) & ","

            Call sub日次CSVﾃﾞｰﾀ設定()

            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, mstrData) = True Then

            Else

                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                fncCSV_Write_Item = False
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Appends quantities, costs and sale values for mRow, with three ratio columns per group
    ''' formatted "###0.00". When either operand is 0 the ratio is written as 0.00, so no division
    ''' by zero happens. For example, current total quantity 150 against prior 120 gives 125.00.
    ''' </summary>
    Public Sub sub日次CSVﾃﾞｰﾀ設定()

        mstrData = mstrData & mRow.Item("D_KOSU").ToString() & ","
        mstrData = mstrData & mRow.Item("D_H_KOSU").ToString() & ","
        mstrData = mstrData & mRow.Item("D_TOTAL_KOSU").ToString() & ","

        ' Or evaluates both sides, but each side is only a Decimal conversion and comparison. The
        ' division stays in the Else branch.
        If CType(mRow.Item("D_TOTAL_KOSU"), Decimal) = 0 Or CType(mRow.Item("ZD_TOTAL_KOSU"), Decimal) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CType(mRow.Item("D_TOTAL_KOSU"), Decimal) / CType(mRow.Item("ZD_TOTAL_KOSU"), Decimal)) * 100, "###0.00") & ","
        End If

        ' Cost amounts are written only when gintIni下代表示 is non-zero, matching the title row.
        If gintIni下代表示 <> 0 Then
            mstrData = mstrData & mRow.Item("D_DKEI").ToString() & ","
            mstrData = mstrData & mRow.Item("D_H_DKEI").ToString() & ","
            mstrData = mstrData & mRow.Item("D_N_DKEI").ToString() & ","
            mstrData = mstrData & mRow.Item("D_TOTAL_DKEI").ToString() & ","
        End If

        If CType(mRow.Item("D_TOTAL_DKEI"), Decimal) = 0 Or CType(mRow.Item("ZD_TOTAL_DKEI"), Decimal) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CType(mRow.Item("D_TOTAL_DKEI"), Decimal) / CType(mRow.Item("ZD_TOTAL_DKEI"), Decimal)) * 100, "###0.00") & ","
        End If

        ' Budget ratio compares current total cost with D_YOSAN, which is filled only from type 1
        ' (current period) rows.
        If CType(mRow.Item("D_TOTAL_DKEI"), Decimal) = 0 Or CType(mRow.Item("D_YOSAN"), Decimal) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format(((CType(mRow.Item("D_TOTAL_DKEI"), Decimal) / CType(mRow.Item("D_YOSAN"), Decimal))) * 100, "###0.00") & ","
        End If

        mstrData = mstrData & mRow.Item("D_UKEI").ToString() & ","
        mstrData = mstrData & mRow.Item("D_H_UKEI").ToString() & ","
        mstrData = mstrData & mRow.Item("D_B_UKEI").ToString() & ","
        mstrData = mstrData & mRow.Item("D_TOTAL_UKEI").ToString() & ","

        If CType(mRow.Item("D_TOTAL_UKEI"), Decimal) = 0 Or CType(mRow.Item("ZD_TOTAL_UKEI"), Decimal) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CType(mRow.Item("D_TOTAL_UKEI"), Decimal) / CType(mRow.Item("ZD_TOTAL_UKEI"), Decimal)) * 100, "###0.00") & ","
        End If

    End Sub

    ''' <summary>
    ''' Defines gdtbMain: a composite primary key on TENPO and BUMON, codes, and Decimal amount
    ''' columns defaulting to 0. D_ columns receive the current period (type 1) and ZD_ columns the
    ''' prior-year period (type 2). Columns.Add fails on a name already present, so this runs on a
    ''' table without these columns; Load calls it once.
    ''' </summary>
    Private Sub subMainDataTable_Set()

        ' Clear removes rows only. The column definitions added below are not affected.
        gdtbMain.Clear()                                '----登録前初期化

        Dim Keys(1) As DataColumn

        Keys(0) = gdtbMain.Columns.Add("TENPO", GetType(System.Int32))
        Keys(1) = gdtbMain.Columns.Add("BUMON", GetType(System.Int32))

        ' Defaults of 0 let subMain_Update convert existing values with CDec on a freshly created
        ' row without meeting DBNull.
        gdtbMain.Columns("TENPO").DefaultValue = 0
        gdtbMain.Columns("BUMON").DefaultValue = 0

        ' The key lets subRowData_Syori locate a store-department row with Rows.Find.
        gdtbMain.PrimaryKey = Keys

        gdtbMain.Columns.Add("NAME", GetType(System.String))
        gdtbMain.Columns("NAME").DefaultValue = ""

        gdtbMain.Columns.Add("DBNRI", GetType(System.Int32))
        gdtbMain.Columns("DBNRI").DefaultValue = 0
        gdtbMain.Columns.Add("BUNRI", GetType(System.Int32))
        gdtbMain.Columns("BUNRI").DefaultValue = 0

        gdtbMain.Columns.Add("D_KOSU", GetType(System.Decimal))
        gdtbMain.Columns("D_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("D_DKEI", GetType(System.Decimal))
        gdtbMain.Columns("D_DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("D_UKEI", GetType(System.Decimal))
        gdtbMain.Columns("D_UKEI").DefaultValue = 0
        gdtbMain.Columns.Add("D_YOSAN", GetType(System.Decimal))
        gdtbMain.Columns("D_YOSAN").DefaultValue = 0
        gdtbMain.Columns.Add("D_H_KOSU", GetType(System.Decimal))
        gdtbMain.Columns("D_H_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("D_H_DKEI", GetType(System.Decimal))
        gdtbMain.Columns("D_H_DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("D_H_UKEI", GetType(System.Decimal))
        gdtbMain.Columns("D_H_UKEI").DefaultValue = 0
        gdtbMain.Columns.Add("D_N_KOSU", GetType(System.Decimal))
        gdtbMain.Columns("D_N_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("D_N_DKEI", GetType(System.Decimal))
        gdtbMain.Columns("D_N_DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("D_N_UKEI", GetType(System.Decimal))
        gdtbMain.Columns("D_N_UKEI").DefaultValue = 0
        gdtbMain.Columns.Add("D_B_KOSU", GetType(System.Decimal))
        gdtbMain.Columns("D_B_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("D_B_DKEI", GetType(System.Decimal))
        gdtbMain.Columns("D_B_DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("D_B_UKEI", GetType(System.Decimal))
        gdtbMain.Columns("D_B_UKEI").DefaultValue = 0
        gdtbMain.Columns.Add("D_TOTAL_KOSU", GetType(System.Decimal))
        gdtbMain.Columns("D_TOTAL_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("D_TOTAL_DKEI", GetType(System.Decimal))
        gdtbMain.Columns("D_TOTAL_DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("D_TOTAL_UKEI", GetType(System.Decimal))
        gdtbMain.Columns("D_TOTAL_UKEI").DefaultValue = 0

        gdtbMain.Columns.Add("ZD_KOSU", GetType(System.Decimal))
        gdtbMain.Columns("ZD_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_DKEI", GetType(System.Decimal))
        gdtbMain.Columns("ZD_DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_UKEI", GetType(System.Decimal))
        gdtbMain.Columns("ZD_UKEI").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_H_KOSU", GetType(System.Decimal))
        gdtbMain.Columns("ZD_H_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_H_DKEI", GetType(System.Decimal))
        gdtbMain.Columns("ZD_H_DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_H_UKEI", GetType(System.Decimal))
        gdtbMain.Columns("ZD_H_UKEI").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_N_KOSU", GetType(System.Decimal))
        gdtbMain.Columns("ZD_N_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_N_DKEI", GetType(System.Decimal))
        gdtbMain.Columns("ZD_N_DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_N_UKEI", GetType(System.Decimal))
        gdtbMain.Columns("ZD_N_UKEI").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_B_KOSU", GetType(System.Decimal))
        gdtbMain.Columns("ZD_B_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_B_DKEI", GetType(System.Decimal))
        gdtbMain.Columns("ZD_B_DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_B_UKEI", GetType(System.Decimal))
        gdtbMain.Columns("ZD_B_UKEI").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_TOTAL_KOSU", GetType(System.Decimal))
        gdtbMain.Columns("ZD_TOTAL_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_TOTAL_DKEI", GetType(System.Decimal))
        gdtbMain.Columns("ZD_TOTAL_DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_TOTAL_UKEI", GetType(System.Decimal))
        gdtbMain.Columns("ZD_TOTAL_UKEI").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Folds every row returned by the aggregation form into gdtbMain, passing the type through to
    ''' say which column set receives the amounts.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer)

        With gFrm集計明細

            Dim intCount As Integer '件数カウント用
            Dim intMax As Integer '件数

            intMax = .gudtOutTable_1.Rows.Count

            For intCount = 0 To intMax - 1
                Call subRowData_Syori(intType, .gudtOutTable_1.Rows(intCount))
            Next

        End With

    End Sub

    ''' <summary>
    ''' Loads one aggregation row into gItemData and derives totals. Quantity total is SIR_KOSU plus
    ''' SIR_H_KOSU; sale total adds SIR_B_UKEI to both; cost total adds SIR_N_DKEI instead. For
    ''' example, SIR_UKEI 1000, SIR_H_UKEI -100 and SIR_B_UKEI -50 give 850.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal intTYpe As Integer, ByVal dROW As DataRow)
        Dim objKey(1) As Object

        gItemData.intTENPO = CInt(dROW.Item("GTENPO"))
        gItemData.intDbnri = CInt(dROW.Item("GDBNRI"))
        gItemData.intbunri = CInt(dROW.Item("GBUNRI"))
        gItemData.intBumon = CInt(dROW.Item("GBUMON"))
        gItemData.decKosu = CDec(dROW.Item("SIR_KOSU"))
        gItemData.decUkei = CDec(dROW.Item("SIR_UKEI"))
        gItemData.decDkei = CDec(dROW.Item("SIR_DKEI"))

        gItemData.decH_Kosu = CDec(dROW.Item("SIR_H_KOSU"))
        gItemData.decH_Ukei = CDec(dROW.Item("SIR_H_UKEI"))
        gItemData.decH_Dkei = CDec(dROW.Item("SIR_H_DKEI"))
        gItemData.decB_Kosu = CDec(dROW.Item("SIR_B_KOSU"))
        gItemData.decB_Ukei = CDec(dROW.Item("SIR_B_UKEI"))
        gItemData.decB_Dkei = CDec(dROW.Item("SIR_B_DKEI"))

        gItemData.decN_Kosu = CDec(dROW.Item("SIR_N_KOSU"))
        gItemData.decN_Ukei = CDec(dROW.Item("SIR_N_UKEI"))
        gItemData.decN_Dkei = CDec(dROW.Item("SIR_N_DKEI"))

        gItemData.decTotal_Kosu = CDec(dROW.Item("SIR_KOSU")) + CDec(dROW.Item("SIR_H_KOSU"))

        gItemData.decTotal_Ukei = CDec(dROW.Item("SIR_UKEI")) + _
                                  CDec(dROW.Item("SIR_H_UKEI")) + _
                                  CDec(dROW.Item("SIR_B_UKEI"))

        gItemData.decTotal_Dkei = CDec(dROW.Item("SIR_DKEI")) + _
                                  CDec(dROW.Item("SIR_H_DKEI")) + _
                                  CDec(dROW.Item("SIR_N_DKEI"))

        ' The budget column is requested only for type 1 (gPara取得(27) in sub集計明細_共通項目作成). Type 2
        ' leaves decYosan as it was, and subMain_Update does not use it for type 2.
        If intTYpe = 1 Then
            gItemData.decYosan = CDec(dROW.Item("YOS_B_DKEI"))
        End If

        Dim rowFind As DataRow

        ' With individual stores selected, the amounts go to the row for this store and
        ' department.
        If gblnItemTenpo = True Then

            objKey(0) = gItemData.intTENPO
            objKey(1) = gItemData.intBumon

            rowFind = gdtbMain.Rows.Find(objKey)

            If rowFind Is Nothing Then
                Call subMain_Insert(intTYpe)
            Else
                Call subMain_Update(intTYpe, rowFind)
            End If
        End If

        ' With store totals selected, TENPO is overwritten with 99999, so the same amounts also
        ' accumulate into the department's all-store row. This must follow the individual-store
        ' step, which still needs the real store code. For example, rows for stores 3 and 5 in
        ' department 10 produce keys (3,10), (5,10) and (99999,10), and the last holds both.
        If gblnAllTenpo = True Then

            gItemData.intTENPO = 99999

            objKey(0) = gItemData.intTENPO
            objKey(1) = gItemData.intBumon

            rowFind = gdtbMain.Rows.Find(objKey)

            If rowFind Is Nothing Then
                Call subMain_Insert(intTYpe)
            Else
                Call subMain_Update(intTYpe, rowFind)

            End If
        End If

    End Sub


    ''' <summary>
    ''' Creates a row from the column defaults, sets the key and codes, and adds the first amounts
    ''' before Rows.Add, so the row joins the table already holding them. DBNRI and BUNRI come from
    ''' the first source row seen for that key.
    ''' </summary>
    Private Sub subMain_Insert(ByVal intType As Integer)

        Dim rowIns As DataRow
        rowIns = gdtbMain.NewRow

        rowIns.Item("TENPO") = gItemData.intTENPO
        rowIns.Item("BUMON") = gItemData.intBumon
        rowIns.Item("DBNRI") = gItemData.intDbnri
        rowIns.Item("BUNRI") = gItemData.intbunri

        Call subMain_Update(intType, rowIns)

        gdtbMain.Rows.Add(rowIns)

    End Sub

    ''' <summary>
    ''' Adds gItemData amounts to the D_ columns for type 1 or to the ZD_ columns for type 2. Any
    ''' other type leaves the row unchanged.
    ''' </summary>
    Private Sub subMain_Update(ByVal intType As Integer, ByVal rowFind As DataRow)

        Select Case intType
            Case 1

                rowFind.Item("D_KOSU") = CDec(rowFind.Item("D_KOSU")) + gItemData.decKosu
                rowFind.Item("D_UKEI") = CDec(rowFind.Item("D_UKEI")) + gItemData.decUkei
                rowFind.Item("D_DKEI") = CDec(rowFind.Item("D_DKEI")) + gItemData.decDkei
                rowFind.Item("D_YOSAN") = CDec(rowFind.Item("D_YOSAN")) + gItemData.decYosan

                rowFind.Item("D_H_KOSU") = CDec(rowFind.Item("D_H_KOSU")) + gItemData.decH_Kosu
                rowFind.Item("D_H_UKEI") = CDec(rowFind.Item("D_H_UKEI")) + gItemData.decH_Ukei
                rowFind.Item("D_H_DKEI") = CDec(rowFind.Item("D_H_DKEI")) + gItemData.decH_Dkei
                rowFind.Item("D_N_KOSU") = CDec(rowFind.Item("D_N_KOSU")) + gItemData.decN_Kosu
                rowFind.Item("D_N_UKEI") = CDec(rowFind.Item("D_N_UKEI")) + gItemData.decN_Ukei
                rowFind.Item("D_N_DKEI") = CDec(rowFind.Item("D_N_DKEI")) + gItemData.decN_Dkei
                rowFind.Item("D_B_KOSU") = CDec(rowFind.Item("D_B_KOSU")) + gItemData.decB_Kosu
                rowFind.Item("D_B_UKEI") = CDec(rowFind.Item("D_B_UKEI")) + gItemData.decB_Ukei
                rowFind.Item("D_B_DKEI") = CDec(rowFind.Item("D_B_DKEI")) + gItemData.decB_Dkei

                rowFind.Item("D_TOTAL_KOSU") = CDec(rowFind.Item("D_TOTAL_KOSU")) + gItemData.decTotal_Kosu
                rowFind.Item("D_TOTAL_UKEI") = CDec(rowFind.Item("D_TOTAL_UKEI")) + gItemData.decTotal_Ukei
                rowFind.Item("D_TOTAL_DKEI") = CDec(rowFind.Item("D_TOTAL_DKEI")) + gItemData.decTotal_Dkei

            Case 2
                rowFind.Item("ZD_KOSU") = CDec(rowFind.Item("ZD_KOSU")) + gItemData.decKosu
                rowFind.Item("ZD_UKEI") = CDec(rowFind.Item("ZD_UKEI")) + gItemData.decUkei
                rowFind.Item("ZD_DKEI") = CDec(rowFind.Item("ZD_DKEI")) + gItemData.decDkei

                rowFind.Item("ZD_H_KOSU") = CDec(rowFind.Item("ZD_H_KOSU")) + gItemData.decH_Kosu
                rowFind.Item("ZD_H_UKEI") = CDec(rowFind.Item("ZD_H_UKEI")) + gItemData.decH_Ukei
                rowFind.Item("ZD_H_DKEI") = CDec(rowFind.Item("ZD_H_DKEI")) + gItemData.decH_Dkei
                rowFind.Item("ZD_N_KOSU") = CDec(rowFind.Item("ZD_N_KOSU")) + gItemData.decN_Kosu
                rowFind.Item("ZD_N_UKEI") = CDec(rowFind.Item("ZD_N_UKEI")) + gItemData.decN_Ukei
                rowFind.Item("ZD_N_DKEI") = CDec(rowFind.Item("ZD_N_DKEI")) + gItemData.decN_Dkei
                rowFind.Item("ZD_B_KOSU") = CDec(rowFind.Item("ZD_B_KOSU")) + gItemData.decB_Kosu
                rowFind.Item("ZD_B_UKEI") = CDec(rowFind.Item("ZD_B_UKEI")) + gItemData.decB_Ukei
                rowFind.Item("ZD_B_DKEI") = CDec(rowFind.Item("ZD_B_DKEI")) + gItemData.decB_Dkei

                rowFind.Item("ZD_TOTAL_KOSU") = CDec(rowFind.Item("ZD_TOTAL_KOSU")) + gItemData.decTotal_Kosu
                rowFind.Item("ZD_TOTAL_UKEI") = CDec(rowFind.Item("ZD_TOTAL_UKEI")) + gItemData.decTotal_Ukei
                rowFind.Item("ZD_TOTAL_DKEI") = CDec(rowFind.Item("ZD_TOTAL_DKEI")) + gItemData.decTotal_Dkei
        End Select

    End Sub

    ''' <summary>
    ''' Handles a function key from the range form. It first resets the progress bar and message and
    ''' copies the radio choices into globals (0 when none in a group is checked). Key 17 opens the
    ''' settings dialog and key 1 closes both forms. Keys 5, 6, 7 and 8 extract data, then preview
    ''' (print type 1), print directly (type 2), write PDF (type 3) or write CSV.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        ' Created on every call, but shown at most once, in whichever output branch runs.
        Dim frmRptPrint As New mFrmRptPrint
        Dim intwk_Ret As Integer

        Dim FrmMT2302_設定 As FrmMT2302_設定

        With gFrmプリント範囲

            .CntFP.mcntFPintPbar(1) = 0  '------Add 2010/09/29
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            gintRbnFlag1 = 0
            gintRbnFlag2 = 0

            If gFrmプリント範囲.rbn1_1.Checked = True Then
                gintRbnFlag1 = 1
            ElseIf gFrmプリント範囲.rbn1_2.Checked = True Then
                gintRbnFlag1 = 2
            End If

            gintRbn1_Type = gintRbnFlag1

            If gFrmプリント範囲.rbn2_1.Checked = True Then
                gintRbnFlag2 = 1
            ElseIf gFrmプリント範囲.rbn2_2.Checked = True Then
                gintRbnFlag2 = 2
            ElseIf gFrmプリント範囲.rbn2_3.Checked = True Then
                gintRbnFlag2 = 3
            ElseIf gFrmプリント範囲.rbn2_4.Checked = True Then
                gintRbnFlag2 = 4
            ElseIf gFrmプリント範囲.rbn2_5.Checked = True Then
                gintRbnFlag2 = 5
            ElseIf gFrmプリント範囲.rbn2_6.Checked = True Then
                gintRbnFlag2 = 6
            End If

            gintRbn2_Type = gintRbnFlag2

            Select Case e

                Case 17
                    FrmMT2302_設定 = New FrmMT2302_設定()
                    FrmMT2302_設定.ShowDialog()
                    FrmMT2302_設定.Dispose()
                    FrmMT2302_設定 = Nothing
                    .CntFP.cntsubFP_Disp(1)

                Case 1
                    glngIni担当者 = .glngIni担当者
                    ' Closing the range form ends its ShowDialog inside Shown, which then also
                    ' closes the host.
                    .Close()
                    Me.Close()

                Case 5
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()

                        ' mdecRec_Cnt holds the row count of gdtbMain once extraction has
                        ' finished, so 0 means there is nothing to output. Message 15 has then
                        ' already been shown.
                        If mdecRec_Cnt > 0 Then
                            gintPrintType = 1
                            frmRptPrint.ShowDialog()
                            frmRptPrint.Dispose()
                            frmRptPrint = Nothing
                        End If
                    End If

                Case 6
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()

                        If mdecRec_Cnt > 0 Then

                            With gobjCommDB
                                If .FncGET_MSG(24, 24) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            .CntFP.cntsubFP_Disp(5)
                            .CntFP.Refresh()

                            gintPrintType = 2
                            frmRptPrint.ShowDialog()
                            frmRptPrint.Dispose()
                            frmRptPrint = Nothing

                            With gobjCommDB
                                If .FncGET_MSG(25, 25) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            .CntFP.cntsubFP_Disp(5)
                            .CntFP.Refresh()

                        End If
                    End If

                Case 7
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            '                           PDF書き込みメッセージ出力

                            With gobjCommDB
                                If .FncGET_MSG(28, 28) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            '                           PDF書き込み処理

                            intwk_Ret = subPDFFile_Out()

                            ' The report form runs in PDF mode only when the file dialog returned
                            ' status 0; other statuses have already posted their message.
                            If intwk_Ret = 0 Then
                                gintPrintType = 3
                                frmRptPrint.ShowDialog()
                                frmRptPrint.Dispose()
                                frmRptPrint = Nothing
                            End If
                        Else
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If

                Case 8
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            '                       ＣＳＶ書き出し
                            Call subＣＳＶ書出処理()
                        Else
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If

                    End If
            End Select
        End With

    End Sub

    ''' <summary>
    ''' Blocks extraction when the range form reports an entry error or when neither store checkbox
    ''' is checked; both cases show message 17. Without a checked box, subRowData_Syori would add no
    ''' rows.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean

        fnc実行条件チェック = True
        '集計期間チェック
        With gFrmプリント範囲

            If .mblnERR_On = True Then       ''---ADD 2013/02/13
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If

            If .chk1_1.Checked = False And .chk1_2.Checked = False Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If

        End With

    End Function

    ''' <summary>
    ''' Resets and fills the aggregation form's parameters. Grouping levels 0 to 3 are store, 大分類,
    ''' 分類 and 部門 (gPara基本 3 to 6). Fetch flags 13 to 16 are set, plus 27 for type 1 only. Each
    ''' enabled item adds a range filter unless its range is full (From 0 and To at or above the
    ''' maximum). For example, 部門 0 to 9999 adds no filter, while 10 to 20 filters 10 to 20.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成(ByVal intType As Integer)

        With gFrm集計明細

            .subPara_new()          'パラメータ初期化

            .gintDataTableNo = 1    'データテーブル№
            .gintBaraType = 0
            .gblnFrmDisp = True '----Add 2014/12/22
            .gintTanaDate = 0
            .gPara基本(3).intGroup = 0
            .gPara基本(4).intGroup = 1
            .gPara基本(5).intGroup = 2
            .gPara基本(6).intGroup = 3

            .gPara取得(13).blnGetFlag = True
            .gPara取得(14).blnGetFlag = True
            .gPara取得(15).blnGetFlag = True
            .gPara取得(16).blnGetFlag = True


            If intType = 1 Then
                .gPara取得(27).blnGetFlag = True
            End If

            .gPara明細(1).blnGetFlag = True
            .gPara明細(2).blnGetFlag = True
            .gPara明細(3).blnGetFlag = True

            ' Passed to the aggregation form unchanged as parameter 4's hint text.
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

            ' With processing store 99999 the typed store range applies, and a full 0 to 99999
            ' range means no store filter. Otherwise the filter is fixed to the processing store.
            If gudt項目Data(1).mintFlag = 1 Then    '店舗

                If gintIni処理店舗 = 99999 Then
                    If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        .gPara基本(3).blnWhereFlag = False
                    Else
                        .gPara基本(3).blnWhereFlag = True
                        .gPara基本(3).lngFrom = gFrmプリント範囲.txt店舗From.Text
                        .gPara基本(3).lngTo = gFrmプリント範囲.txt店舗To.Text
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If

            ' The date filter is always on. Its From and To are set by subプリント実行処理 after this
            ' method returns.
            .gPara基本(1).blnWhereFlag = True

            If gudt項目Data(4).mintFlag = 1 Then    '大分類
                If CLng(gFrmプリント範囲.txt大分類From.Text) = 0 And CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then
                Else
                    .gPara基本(4).blnWhereFlag = True
                    .gPara基本(4).lngFrom = gFrmプリント範囲.txt大分類From.Text
                    .gPara基本(4).lngTo = gFrmプリント範囲.txt大分類To.Text
                End If
            End If

            If gudt項目Data(5).mintFlag = 1 Then    '分類
                If CLng(gFrmプリント範囲.txt分類From.Text) = 0 And CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then
                Else
                    .gPara基本(5).blnWhereFlag = True
                    .gPara基本(5).lngFrom = gFrmプリント範囲.txt分類From.Text
                    .gPara基本(5).lngTo = gFrmプリント範囲.txt分類To.Text
                End If
            End If

            If gudt項目Data(6).mintFlag = 1 Then    '部門
                If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                Else
                    .gPara基本(6).blnWhereFlag = True
                    .gPara基本(6).lngFrom = gFrmプリント範囲.txt部門From.Text
                    .gPara基本(6).lngTo = gFrmプリント範囲.txt部門To.Text
                End If
            End If

            If gudt項目Data(7).mintFlag = 1 Then    '仕入先
                If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
                Else
                    .gPara基本(7).blnWhereFlag = True
                    .gPara基本(7).lngFrom = gFrmプリント範囲.txt仕入先From.Text
                    .gPara基本(7).lngTo = gFrmプリント範囲.txt仕入先To.Text
                End If
            End If

            If gudt項目Data(8).mintFlag = 1 Then    'メーカー
                If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                Else
                    .gPara基本(8).blnWhereFlag = True
                    .gPara基本(8).lngFrom = gFrmプリント範囲.txtメーカーFrom.Text
                    .gPara基本(8).lngTo = gFrmプリント範囲.txtメーカーTo.Text
                End If
            End If

            ' Item slots and parameter indexes differ from here on: クラス slot 12 uses parameter 9,
            ' 商品 slot 9 uses 10, 担当者 slot 11 uses 11, 得意先 slot 10 uses 12, 委託 slot 13 uses 19,
            ' レポート slot 14 uses 15 and レジ slot 15 uses 20.
            If gudt項目Data(12).mintFlag = 1 Then    'クラス
                If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
                Else
                    .gPara基本(9).blnWhereFlag = True
                    .gPara基本(9).lngFrom = gFrmプリント範囲.txtクラスFrom.Text
                    .gPara基本(9).lngTo = gFrmプリント範囲.txtクラスTo.Text


                End If
            End If

            If gudt項目Data(9).mintFlag = 1 Then    '商品
                If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(10).blnWhereFlag = True
                    .gPara基本(10).lngFrom = gFrmプリント範囲.txt商品From.Text
                    .gPara基本(10).lngTo = gFrmプリント範囲.txt商品To.Text
                End If
            End If

            If gudt項目Data(11).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(11).blnWhereFlag = True
                    .gPara基本(11).lngFrom = gFrmプリント範囲.txt担当者From.Text
                    .gPara基本(11).lngTo = gFrmプリント範囲.txt担当者To.Text
                End If
            End If

            If gudt項目Data(10).mintFlag = 1 Then    '得意先
                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(12).blnWhereFlag = True
                    .gPara基本(12).lngFrom = gFrmプリント範囲.txt得意先From.Text
                    .gPara基本(12).lngTo = gFrmプリント範囲.txt得意先To.Text
                End If
            End If

            If gudt項目Data(13).mintFlag = 1 Then    '委託
                If CLng(gFrmプリント範囲.txt委託From.Text) = 0 And CLng(gFrmプリント範囲.txt委託To.Text) = 999999999 Then
                Else
                    .gPara基本(19).blnWhereFlag = True
                    .gPara基本(19).lngFrom = gFrmプリント範囲.txt委託From.Text
                    .gPara基本(19).lngTo = gFrmプリント範囲.txt委託To.Text
                End If
            End If

            If gudt項目Data(14).mintFlag = 1 Then    'レポート
                If CLng(gFrmプリント範囲.txtレポートFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレポートTo.Text) >= 9999 Then
                Else
                    .gPara基本(15).blnWhereFlag = True
                    .gPara基本(15).lngFrom = gFrmプリント範囲.txtレポートFrom.Text
                    .gPara基本(15).lngTo = gFrmプリント範囲.txtレポートTo.Text
                End If
            End If

            If gudt項目Data(15).mintFlag = 1 Then    'レジ
                If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                Else
                    .gPara基本(20).blnWhereFlag = True
                    .gPara基本(20).lngFrom = gFrmプリント範囲.txtレジFrom.Text
                    .gPara基本(20).lngTo = gFrmプリント範囲.txtレジTo.Text
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' Reuses the common object's file-dialog settings with a PDF name, filter and the configured
    ''' PDF folder; unlike CSV, no last-used folder is remembered. Status 0 shows message 29, 1
    ''' shows 21, 2 shows 23 and others show 20. The status is returned so the caller opens the
    ''' report form only on 0.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer

        Dim intReturn_Flg As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"      '2012/08/11 Add
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        gobjCommDB.pfcCSV_Write_Main()
        intReturn_Flg = gobjCommDB.mintCSV_Write_Status

        Select Case intReturn_Flg

            Case 0
                With gobjCommDB
                    If .FncGET_MSG(29, 29) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 2
                With gobjCommDB
                    If .FncGET_MSG(23, 23) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End Select

        subPDFFile_Out = intReturn_Flg

    End Function

    ''' <summary>
    ''' Runs the extraction in five progress steps. It clears the tables and optionally loads
    ''' department master rows into gdtbMain. It then aggregates the chosen period (type 1), then
    ''' the same period a year earlier (type 2). Finally it sorts gdtbMain into a new table and sets
    ''' mdecRec_Cnt to the final row count.
    ''' </summary>
    Private Sub subプリント実行処理()

        Dim dts As DataTable
        Dim dtv As DataView
        Dim appRowView As DataRowView
        Dim lngENDDate As Long
        Dim lngStartDate As Long
        Dim datDate As Date
        Dim datYoyasDate As Date
        Dim datYoyasDateTo As Date
        Dim strSort As String = "TENPO , DBNRI , BUNRI , BUMON "

        With gFrmプリント範囲

            .CntFP.mcntFPintPbar(0) = 5 '最大値5
            .CntFP.mcntFPintPbar(1) = 1 '１
            .CntFP.cntsubFP_Disp(6)

            '抽出処理中
            With gobjCommDB
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            ' The checkbox states are stored in globals that subRowData_Syori reads for every row.
            gblnItemTenpo = .chk1_1.Checked
            gblnAllTenpo = .chk1_2.Checked

            gdtbMain.Clear()
            gdtbKyaku.Clear()
            mdecRec_Cnt = 0

            ' Title item Flag 1 loads departments with the full range 0 to 9999, and Flag 2 uses
            ' the typed department range. The default definition has Flag 0000, so neither branch
            ' runs and gdtbMain is filled only from aggregation rows.
            If gudt項目Data(0).mintFlag = 1 Then

                'データ
                gobjBumon.mintKaisya = gintIni会社
                If gintIni処理店舗 = 99999 Then
                    gobjBumon.FncBUMON_DataTable_Get_A(gdtbMain, gblnItemTenpo, gblnAllTenpo, .txt店舗From.Text, .txt店舗To.Text, 0, 9999)
                Else
                    ' With a fixed processing store, the store From text is passed as both bounds.
                    gobjBumon.FncBUMON_DataTable_Get_A(gdtbMain, gblnItemTenpo, gblnAllTenpo, .txt店舗From.Text, .txt店舗From.Text, 0, 9999)
                End If
            End If

            If gudt項目Data(0).mintFlag = 2 Then

                'データ
                gobjBumon.mintKaisya = gintIni会社
                If gintIni処理店舗 = 99999 Then
                    gobjBumon.FncBUMON_DataTable_Get_A(gdtbMain, gblnItemTenpo, gblnAllTenpo, .txt店舗From.Text, .txt店舗To.Text, .txt部門From.Text, .txt部門To.Text)
                Else
                    gobjBumon.FncBUMON_DataTable_Get_A(gdtbMain, gblnItemTenpo, gblnAllTenpo, .txt店舗From.Text, .txt店舗From.Text, .txt部門From.Text, .txt部門To.Text)
                End If
            End If

            '期間集計用
            .CntFP.mcntFPintPbar(1) = 2 '２
            .CntFP.cntsubFP_Disp(6)

            ' The date manager needs the week start day, fiscal start and closing day before its
            ' range functions derive week, month, quarter and year ranges from the start date.
            gobj日付管理.mint週開始 = gintIni週開始曜日
            gobj日付管理.mint期首 = gint期首
            gobj日付管理.mint締日 = gint締日

            gobj日付管理.mintStartDate = CInt(Replace(.txt日付From.Text, "/", ""))
            gobj日付管理.mintEndDate = CInt(Replace(.txt日付From.Text, "/", ""))

            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()

            ' Picks the current range from the period radio. Option 1 is the single From date,
            ' options 2 to 5 use the ranges derived by the date manager, and option 6 uses the
            ' typed From and To dates.
            Select Case gintRbnFlag2

                Case 1
                    lngStartDate = CLng(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
                    lngENDDate = CLng(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))

                Case 2
                    lngStartDate = gobj日付管理.mintStart週日付
                    lngENDDate = gobj日付管理.mintEnd週日付

                Case 3
                    lngStartDate = gobj日付管理.mintStart月日付
                    lngENDDate = gobj日付管理.mintEnd月日付

                Case 4
                    lngStartDate = gobj日付管理.mintStart４半日付
                    lngENDDate = gobj日付管理.mintEnd４半日付

                Case 5
                    lngStartDate = gobj日付管理.mintStart年日付
                    lngENDDate = gobj日付管理.mintEnd年日付

                Case 6
                    lngStartDate = CLng(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
                    lngENDDate = CLng(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))

            End Select

            Call sub集計明細_共通項目作成(1)

            With gFrm集計明細

                .gPara基本(1).lngFrom = lngStartDate
                .gPara基本(1).lngTo = lngENDDate
                ' The aggregation form runs its query while shown modally (gblnFrmDisp is True).
                ' Its result is read from gudtOutTable_1 after it returns.
                .ShowDialog()

                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

            End With

            Call subdtbData_To_dtbMain_Syori(1)

            .CntFP.mcntFPintPbar(1) = 3 '３
            .CntFP.cntsubFP_Disp(6)

            ' The prior-year base date is one year before the From date. AddYears moves Feb 29 to
            ' Feb 28 when the earlier year has no leap day.
            datDate = CType(.txt日付From.Text, Date)
            datYoyasDate = datDate.AddYears(-1)
            datDate = CType(.txt日付From.Text, Date)
            datYoyasDateTo = datDate.AddYears(-1)

            ' CStr of a Date follows the current culture's short date format. Removing "/" gives
            ' the yyyyMMdd integer only when that format is yyyy/MM/dd.
            gobj日付管理.mintStartDate = CInt(Replace(CStr(datYoyasDate), "/", ""))
            gobj日付管理.mintEndDate = CInt(Replace(CStr(datYoyasDateTo), "/", ""))

            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()

            Select Case gintRbnFlag2

                Case 1
                    lngStartDate = gobj日付管理.mintStartDate
                    lngENDDate = gobj日付管理.mintEndDate

                Case 2
                    lngStartDate = gobj日付管理.mintStart週日付
                    lngENDDate = gobj日付管理.mintEnd週日付

                Case 3
                    lngStartDate = gobj日付管理.mintStart月日付
                    lngENDDate = gobj日付管理.mintEnd月日付

                Case 4
                    lngStartDate = gobj日付管理.mintStart４半日付
                    lngENDDate = gobj日付管理.mintEnd４半日付

                Case 5
                    lngStartDate = gobj日付管理.mintStart年日付
                    lngENDDate = gobj日付管理.mintEnd年日付

                ' For a typed range, both ends are moved back one year independently of the date
                ' manager.
                Case 6
                    datDate = CType(.txt日付From.Text, Date)
                    datYoyasDate = datDate.AddYears(-1)
                    datDate = CType(.txt日付To.Text, Date)
                    datYoyasDateTo = datDate.AddYears(-1)

                    lngStartDate = CInt(Replace(CStr(datYoyasDate), "/", ""))
                    lngENDDate = CInt(Replace(CStr(datYoyasDateTo), "/", ""))

            End Select

            '仕入累積(KEY:店舗、部門)()
            Call sub集計明細_共通項目作成(2)

            With gFrm集計明細
                .gPara基本(1).lngFrom = lngStartDate
                .gPara基本(1).lngTo = lngENDDate
                .ShowDialog()

                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

            End With

            Call subdtbData_To_dtbMain_Syori(2)

            .CntFP.mcntFPintPbar(1) = 4 '４
            .CntFP.cntsubFP_Disp(6)

            ' Rows are copied in the view's sort order (store, 大分類, 分類, 部門) into a clone with the
            ' same schema and key. gdtbMain then refers to the sorted copy, so the 99999 total
            ' rows follow the real stores.
            dtv = gdtbMain.DefaultView
            dts = gdtbMain.Clone
            dtv.Sort = strSort

            For Each appRowView In dtv
                dts.ImportRow(appRowView.Row)
            Next

            gdtbMain.Clear()
            gdtbMain = dts

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            .CntFP.mcntFPintPbar(1) = 5
            .CntFP.cntsubFP_Disp(6)

            ' Replaces the two aggregation row counts added above with the number of
            ' store-department rows actually built.
            mdecRec_Cnt = gdtbMain.Rows.Count

            ' With no rows it shows message 15, returns focus to the store field when enabled
            ' (otherwise the date field) and resets the progress bar. The callers then skip
            ' output.
            If mdecRec_Cnt = 0 Then

                With gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If
                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)
            End If
        End With

    End Sub
End Class
