Option Strict Off
Option Explicit On

Imports Npgsql

''' <summary>
''' Values and objects that every form and report of MT2302 shares.
''' </summary>
Public Module modGlobal

#Region "構造体"
    Public Structure 項目Data
        Public mstrName As String
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    ''' <summary>
    ''' A check or radio group of the definition: the frame, then up to six options (the report
    ''' reads captions 7 and 8 too).
    ''' </summary>
    Public Structure ボックス項目Data
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        Public mblnchkNm1Flag As Boolean
        Public mintchkNm1_X As Integer
        Public mintchkNm1_Y As Integer
        Public mstrchkNm1 As String
        Public mblnchkNm1_Chk As Boolean
        Public mblnchkNm2Flag As Boolean
        Public mintchkNm2_X As Integer
        Public mintchkNm2_Y As Integer
        Public mstrchkNm2 As String
        Public mblnchkNm2_Chk As Boolean
        Public mblnchkNm3Flag As Boolean
        Public mintchkNm3_X As Integer
        Public mintchkNm3_Y As Integer
        Public mstrchkNm3 As String
        Public mblnchkNm3_Chk As Boolean
        Public mblnchkNm4Flag As Boolean
        Public mintchkNm4_X As Integer
        Public mintchkNm4_Y As Integer
        Public mstrchkNm4 As String
        Public mblnchkNm4_Chk As Boolean
        Public mblnchkNm5Flag As Boolean
        Public mintchkNm5_X As Integer
        Public mintchkNm5_Y As Integer
        Public mstrchkNm5 As String
        Public mblnchkNm5_Chk As Boolean
        Public mblnchkNm6Flag As Boolean
        Public mintchkNm6_X As Integer
        Public mintchkNm6_Y As Integer
        Public mstrchkNm6 As String
        Public mblnchkNm6_Chk As Boolean
        Public mstrchkNm7 As String
        Public mstrchkNm8 As String
    End Structure

    Public Structure 帳票ヘッダー項目Data
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure

    Public Structure CommandData
        Public mstrCommand As String
    End Structure

    ''' <summary>
    ''' One aggregated source row on its way into gdtbMain.
    ''' </summary>
    Public Structure ItemData
        Public intTENPO As Integer
        Public intDbnri As Integer
        Public intbunri As Integer
        Public intBumon As Integer
        ''' <summary>
        ''' Decimal keeps quantities and amounts exact when rows are added up, where Single or
        ''' Double would round.
        ''' </summary>
        Public decKosu As Decimal
        Public decUkei As Decimal
        Public decDkei As Decimal
        Public decH_Kosu As Decimal
        Public decH_Ukei As Decimal
        Public decH_Dkei As Decimal
        Public decB_Kosu As Decimal
        Public decB_Ukei As Decimal
        Public decB_Dkei As Decimal
        Public decN_Kosu As Decimal
        Public decN_Ukei As Decimal
        Public decN_Dkei As Decimal
        Public decTotal_Kosu As Decimal
        Public decTotal_Ukei As Decimal
        Public decTotal_Dkei As Decimal
        Public decYosan As Decimal
    End Structure
#End Region

#Region "初期設定の写し"
    ''' <summary>
    ''' Typed copies of the text fields of gobjCommDB.Xml初期設定, in the same order. psb共通終了 serializes
    ''' only that structure, so a change made here reaches INI\初期設定.xml only if it is copied back
    ''' into the structure first.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String = ""
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String = ""
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String = ""
    Public gstrIniCSV_READ_PATH As String = ""
    Public gstrIniCSV_READ_PATHLast As String = ""
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String = ""
    Public gstrIniCSV_WRITE_PATHLast As String = ""
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String = ""
    Public gstrIniPDF_PATH As String = ""
    Public gstrIniLOG_PATH As String = ""
    Public gstrIniLOG As String = ""
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    ''' <summary>
    ''' Starts at 99999, the same store code clsBumon.FncBUMON_DataTable_Get_A uses for its rows
    ''' under blnAllTenpo.
    ''' </summary>
    Public gintIni処理店舗 As Integer = 99999
    ''' <summary>
    ''' The printer that mFrmRptPrint uses for print type 2 only when gstrPrinterNm is empty.
    ''' </summary>
    Public gstrIniプリンター As String = ""
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer
#End Region

#Region "プログラム情報"
    ''' <summary>
    ''' Prefixes the preview window's title in mFrmRptPrint, ahead of gHeaderTitle.
    ''' </summary>
    Public Const gstrPGMID As String = "MT2302"
    Public gstrVER As String = ""
    Public gstrAPL_PATH As String = ""
    ''' <summary>
    ''' The preview title strips both full-width and half-width spaces from this, so "月別 集計" shows
    ''' as "月別集計".
    ''' </summary>
    Public gHeaderTitle As String = ""
    ''' <summary>
    ''' The definition's printer; when not empty it wins over gstrIniプリンター for print type 2.
    ''' </summary>
    Public gstrPrinterNm As String = ""
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer

    ''' <summary>
    ''' Header slot 1: the 名称 of the settings.
    ''' </summary>
    Public ReadOnly Property gstrName As String
        Get
            ' Read on every access, so a later change to gstrIni名称 shows in the header without
            ' updating anything else.
            Return gstrIni名称
        End Get
    End Property
#End Region

#Region "画面定義と実行条件"
    ''' <summary>
    ''' VB array bounds are upper indexes, so (23) holds 24 item definitions, 0 to 23; the arrays
    ''' below likewise hold 3 check groups, 4 radio groups, 5 header sets and 6 commands.
    ''' </summary>
    Public gudt項目Data(23) As 項目Data
    Public gudtチェックボックス項目Data(2) As ボックス項目Data
    Public gudtラジオボックス項目Data(3) As ボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目Data
    Public gudtCommandData(5) As CommandData
    ''' <summary>
    ''' One shared row buffer; as a structure, assigning it to another variable copies every field
    ''' rather than sharing them.
    ''' </summary>
    Public gItemData As ItemData

    Public gintRbnFlag1 As Integer
    Public gintRbnFlag2 As Integer
    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean
    ''' <summary>
    ''' 1 preview (F5), 2 printer (F6), 3 PDF file (F7).
    ''' </summary>
    Public gintPrintType As Integer

    ''' <summary>
    ''' Created with the module, so it is never Nothing; mFrmRptPrint runs the report over it once
    ''' it is sorted.
    ''' </summary>
    Public gdtbMain As New DataTable
    Public gdtbKyaku As New DataTable
#End Region

#Region "色"
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black
#End Region

#Region "共有オブジェクト"
    ''' <summary>
    ''' Never Nothing, so that Load can ask its State before anything opened it.
    ''' </summary>
    Public mcnnMate As New NpgsqlConnection

    ''' <summary>
    ''' Owns its own mcnnMate, separate from the module's. pfcDBOpen opens that one with the Xmlオラクル
    ''' string, so pfc共通開始 must have loaded the settings first; fnc名称取得 and the print sequence
    ''' update both query through it and fail while it is closed.
    ''' </summary>
    Public gobjCommDB As New clsCommDB
    ''' <summary>
    ''' Each helper inherits mcnnMate and mobjcommDB from clsMaster; both start as Nothing and must
    ''' be assigned before any helper runs a query, or NpgsqlCommand gets no connection.
    ''' </summary>
    Public gobjTenpo As New clsTenpo
    Public gobjDbnri As New clsDbnri
    Public gobjBunri As New clsBunri
    ''' <summary>
    ''' FncBUMON_DataTable_Get_A calls Rows.Find with the pair {TENPO, BUMON}, so the DataTable it
    ''' is given needs a primary key of exactly those two columns in that order, plus DBNRI and
    ''' BUNRI columns.
    ''' </summary>
    Public gobjBumon As New clsBumon
    Public gobjTanto As New clsTanto
    Public gobjSiire As New clsSiire
    Public gobjMaker As New clsMaker
    Public gobjSyohn As New clsSyohn
    Public gobjKmf As New clsKmf
    Public gobjClass As New clsClass
    Public gobjRegmf As New clsRegmf
    ''' <summary>
    ''' fncシステム_get reads the company from mudtSYSTM(0).mintKAISYA, so that field must be set before
    ''' the call; subシステム_Clear_All leaves one empty entry whose company is 0.
    ''' </summary>
    Public gobjSystm As New clsSystm
    Public gobj日付管理 As New cls日付管理

    Public gFrmMs_Get As New FrmMs_Get
    Public gFrm集計明細 As New Frm集計明細
    ''' <summary>
    ''' Must stay above gcntFP: module fields initialize in declaration order, and gcntFP reads
    ''' gFrmプリント範囲.CntFP, which would throw a NullReferenceException if this form were not yet
    ''' created.
    ''' </summary>
    Public gFrmプリント範囲 As New Frmプリント範囲
    ''' <summary>
    ''' The function-key panel of the print-range screen; the report moves its progress bar.
    ''' </summary>
    Public gcntFP As CntFP = gFrmプリント範囲.CntFP
#End Region

#Region "名称取得"
    Public Function gFnc店舗名称取得(ByVal intCode As Integer) As String
        Return fnc名称取得("TENPO", intCode)
    End Function

    Public Function gFnc大分類名称取得(ByVal intCode As Integer) As String
        Return fnc名称取得("DBNRI", intCode)
    End Function

    Public Function gFnc分類名称取得(ByVal intCode As Integer) As String
        Return fnc名称取得("BUNRI", intCode)
    End Function

    Public Function gFnc部門名称取得(ByVal intCode As Integer) As String
        Return fnc名称取得("BUMON", intCode)
    End Function

    ''' <summary>
    ''' The NAME of a code in a master table of the settings' company; "" for an unknown code.
    ''' The table is also the name of its code column.
    ''' </summary>
    Private Function fnc名称取得(ByVal strTable As String, ByVal intCode As Integer) As String
        ' The table name is joined into the text because identifiers cannot be parameters; only
        ' the four literal names of the wrappers above reach it, while the company and code stay
        ' parameters.
        Using cmd As New NpgsqlCommand("SELECT NAME FROM " & strTable & " WHERE KAISYA = @KAISYA AND " & strTable & " = @CODE", gobjCommDB.mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
            cmd.Parameters.AddWithValue("CODE", intCode)
            ' ExecuteScalar gives Nothing when no row matches and DBNull when NAME is null; both
            ' cases return "".
            Dim objName As Object = cmd.ExecuteScalar()
            If objName Is Nothing OrElse IsDBNull(objName) Then
                Return ""
            End If
            Return CStr(objName)
        End Using
    End Function
#End Region

End Module
