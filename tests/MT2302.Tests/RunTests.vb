Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection

Public Class RunTests

    Private Shared ReadOnly SJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Private Const F As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' F8 over 期間指定 2026/11/01–30 on the screen that Shown opens, with 下代表示 1 and then 0;
    ''' then F1, and FormClosed saves the chosen folder.
    ''' </summary>
    <Fact>
    Public Sub F8_WritesCsv_PerStoreAndDepartment_TotalsLast_FolderSaved()
        Dim frm As mFrmMT2302 = StartProgram()
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "mt2302_csv")
        Dim strFile As String = Path.Combine(strDir, "run.csv")
        Dim lstText As New List(Of String())
        Dim raise As Action(Of Integer) = Sub(intKey) CType(GetType(Frmプリント範囲).GetField("Frmプリント範囲_OutEvent", F).GetValue(gFrmプリント範囲), [Delegate]).DynamicInvoke(intKey)
        Directory.CreateDirectory(strDir)
        File.Delete(strFile)
        Using tmr As New Timer With {.Interval = 200}
            AddHandler tmr.Tick, Sub()
                                     tmr.Stop()
                                     SetRange("2026/11/01", "2026/11/30")
                                     WithDialogs(Sub() raise(8), strFile)
                                     lstText.Add(File.ReadAllLines(strFile, SJIS))
                                     gintIni下代表示 = 0
                                     WithDialogs(Sub() raise(8), strFile)
                                     lstText.Add(File.ReadAllLines(strFile, SJIS))
                                     raise(1)
                                 End Sub
            tmr.Start()
            GetType(mFrmMT2302).GetMethod("mFrmMT2302_Shown", F).Invoke(frm, New Object() {frm, EventArgs.Empty})
        End Using

        ' November 2026 of company 1 (not the row of 31 October, not company 2) against November
        ' 2025, budget from YOSAN. Store 1, 101: 100 + 50 bought, -10 returned = 140 against 80
        ' (175.00); cost 14000 + 7000 - 1400 returns - 300 discount = 19300 against 11200 (172.32),
        ' against budget 20000 (96.50); selling price 30000 - 2000 - 500 changed = 27500 against
        ' 16000 (171.88). 店舗合計 101 adds store 2's 40 / 5600 / 8000 (budget 4000).
        Assert.Equal(New String() {
            "部門別仕入詳細表(期間)(MT2302)",
            "店舗,店舗名称,大分類,大分類名称,分類,分類名称,部門,部門名称,仕入数量,返品数量,数量合計,前年比＿数量,仕入原価,返品原価,値引,原価合計,前年比＿原価,予算対比＿原価,仕入売価,返品売価,売価変更,売価合計,前年比＿売価",
            "1,本店,1,食品,11,生鮮,101,青果,150,-10,140,175.00,21000,-1400,-300,19300,172.32,96.50,30000,-2000,-500,27500,171.88,",
            "1,本店,1,食品,11,生鮮,102,鮮魚,30,-5,25,62.50,6000,-1000,-200,4800,60.00,96.00,9000,-1500,0,7500,62.50,",
            "1,本店,1,食品,12,加工食品,121,菓子,80,0,80,0.00,5600,0,0,5600,0.00,0.00,8000,0,-400,7600,0.00,",
            "2,駅前店,1,食品,11,生鮮,101,青果,40,0,40,0.00,5600,0,0,5600,0.00,140.00,8000,0,0,8000,0.00,",
            "2,駅前店,2,日用品,21,洗剤,211,衣料用洗剤,60,-6,54,120.00,12000,-1200,-100,10700,118.89,107.00,18000,-1800,-600,15600,115.56,",
            ",店舗合計,1,食品,11,生鮮,101,青果,190,-10,180,225.00,26600,-1400,-300,24900,222.32,103.75,38000,-2000,-500,35500,221.88,",
            ",店舗合計,1,食品,11,生鮮,102,鮮魚,30,-5,25,62.50,6000,-1000,-200,4800,60.00,96.00,9000,-1500,0,7500,62.50,",
            ",店舗合計,1,食品,12,加工食品,121,菓子,80,0,80,0.00,5600,0,0,5600,0.00,0.00,8000,0,-400,7600,0.00,",
            ",店舗合計,2,日用品,21,洗剤,211,衣料用洗剤,60,-6,54,120.00,12000,-1200,-100,10700,118.89,107.00,18000,-1800,-600,15600,115.56,"}, lstText(0))
        ' 下代表示 0: the same lines without 仕入原価, 返品原価, 値引 and 原価合計 (fields 12–15).
        Assert.Equal(lstText(0).Select(Function(s) String.Join(",", s.Split(","c).Where(Function(x, i) i < 12 Or i > 15))), lstText(1))

        Assert.Equal(strDir, gstrIniCSV_WRITE_PATHLast)
        GetType(mFrmMT2302).GetMethod("mFrmMT2302_FormClosed", F).Invoke(frm, New Object() {frm, Nothing})
        Assert.Contains("<XmlCSV_WRITE_PATHLast>" & strDir & "</XmlCSV_WRITE_PATHLast>", File.ReadAllText(IniPath("初期設定.xml"), SJIS))
    End Sub

    <Fact>
    Public Sub F8_Cancel21_FileInUse22_NoData15()
        Dim frm As mFrmMT2302 = StartProgram()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "mt2302_inuse.csv")
        SetRange("2026/11/01", "2026/11/30")

        WithDialogs(Sub() PressKey(frm, 8))
        Assert.Equal("処理を取り消しました。", gFrmプリント範囲.CntFP.mcntFPstrMsg)

        File.WriteAllText(strFile, "x")
        Using fs As New FileStream(strFile, FileMode.Open, FileAccess.Read, FileShare.None)
            WithDialogs(Sub() PressKey(frm, 8), strFile)
        End Using
        Assert.Equal("ＣＳＶファイルが使用中です。", gFrmプリント範囲.CntFP.mcntFPstrMsg)
        Assert.Equal("x", File.ReadAllText(strFile))

        ' No purchases and no budget in December 2026: message 15 and no dialog.
        SetRange("2026/12/01", "2026/12/31")
        WithDialogs(Sub() PressKey(frm, 8))
        Assert.Equal(New String() {"該当するデータがありません。"}, MsgBoxTexts.ToArray())
        Assert.Equal("", gFrmプリント範囲.CntFP.mcntFPstrMsg)
    End Sub

    <Fact>
    Public Sub Query_FiltersAndGroups_FiguresNotAskedAreZero()
        StartProgram()
        With gFrm集計明細
            .subPara_new()
            .gPara基本(1).blnWhereFlag = True : .gPara基本(1).lngFrom = 20261101 : .gPara基本(1).lngTo = 20261130
            .gPara基本(3).blnWhereFlag = True : .gPara基本(3).lngFrom = 1 : .gPara基本(3).lngTo = 1
            .gPara基本(6).intGroup = 0
            .gPara取得(13).blnGetFlag = True
            .gPara取得(27).blnGetFlag = True
            .ShowDialog()
            ' Store 1, November 2026, company 1: 101 = 100 + 50 (not 999 of 31 October, not 777
            ' of company 2), budget 20000 (not store 2's 4000); returns not asked for: 0.
            Assert.Equal(New String() {"101:150:0:20000", "102:30:0:5000", "121:80:0:0"},
                         .gudtOutTable_1.Rows.Cast(Of DataRow).Select(Function(r) r("GBUMON") & ":" & r("SIR_KOSU") & ":" & r("SIR_H_KOSU") & ":" & r("YOS_B_DKEI")).ToArray())

            .subPara_new()
            .gPara基本(1).intGroup = 1
            .gPara基本(3).intGroup = 0
            .gPara基本(4).blnWhereFlag = True : .gPara基本(4).lngFrom = 1 : .gPara基本(4).lngTo = 1
            .gPara基本(6).blnWhereFlag = True : .gPara基本(6).lngFrom = 101 : .gPara基本(6).lngTo = 101
            .gPara取得(14).blnGetFlag = True
            .ShowDialog()
            ' Department 101 of 大分類 1 on every day, by store then day; purchases not asked for.
            Assert.Equal("GTENPO,GHIDUKE", .gudtOutTable_1.Columns(0).ColumnName & "," & .gudtOutTable_1.Columns(1).ColumnName)
            Assert.Equal(New String() {"1:20251110:0:0", "1:20261031:0:0", "1:20261110:0:-10", "1:20261115:0:0", "2:20261112:0:0"},
                         .gudtOutTable_1.Rows.Cast(Of DataRow).Select(Function(r) r("GTENPO") & ":" & r("GHIDUKE") & ":" & r("SIR_KOSU") & ":" & r("SIR_H_KOSU")).ToArray())
            Assert.Equal(0, .gudtOutTable_1.Rows.Cast(Of DataRow).Sum(Function(r) CDec(r("YOS_B_DKEI")) + CDec(r("SIR_B_UKEI"))))
        End With
    End Sub

    ''' <summary>
    ''' Title flag 2: a zero row for every department of the 部門 range, per store and as 99999.
    ''' </summary>
    <Fact>
    Public Sub Prefill_EveryDepartmentInRange_PerStoreAndTotal_KeepsRows()
        Dim frm As mFrmMT2302 = StartProgram()
        gudt項目Data(0).mintFlag = 2
        SetRange("2026/11/01", "2026/11/30")
        gFrmプリント範囲.txt店舗From.Text = "2" : gFrmプリント範囲.txt店舗To.Text = "3"
        gFrmプリント範囲.txt部門From.Text = "100" : gFrmプリント範囲.txt部門To.Text = "199"
        WithDialogs(Sub() PressKey(frm, 8))
        ' 101, 102 and 121 for stores 2, 3 and 99999; only store 2 bought in range (101: 40).
        Dim strKeys As Func(Of DataTable, String()) = Function(dtb) dtb.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("TENPO") & ":" & r("BUMON") & ":" & r("DBNRI") & ":" & r("BUNRI") & ":" & r("D_KOSU"))).ToArray()
        Dim strExpected() As String = {"2:101:1:11:40", "2:102:1:11:0", "2:121:1:12:0", "3:101:1:11:0", "3:102:1:11:0", "3:121:1:12:0", "99999:101:1:11:40", "99999:102:1:11:0", "99999:121:1:12:0"}
        Assert.Equal(strExpected, strKeys(gdtbMain))

        gobjBumon.FncBUMON_DataTable_Get_A(gdtbMain, True, True, 2, 3, 100, 199)
        Assert.Equal(strExpected, strKeys(gdtbMain))
        Dim dtbAll As DataTable = gdtbMain.Clone()
        gobjBumon.FncBUMON_DataTable_Get_A(dtbAll, False, True, 2, 3, 0, 9999)
        Assert.Equal(New String() {"99999:101:1:11:0", "99999:102:1:11:0", "99999:121:1:12:0", "99999:211:2:21:0"}, strKeys(dtbAll))
    End Sub

    ''' <summary>
    ''' Periods 1, 2 and 4 sum their day, week (from Sunday) and quarter (期首 4), and the same period
    ''' a year before: D_KOSU and ZD_KOSU per store and department.
    ''' </summary>
    <Theory>
    <InlineData(1, "2026/11/15", "1:101:50:0,1:102:30:40")>
    <InlineData(2, "2026/11/10", "1:101:100:80,1:102:0:40,2:101:40:0")>
    <InlineData(4, "2026/11/18", "1:101:1149:80,1:102:30:40,1:121:80:0,2:101:40:0,2:211:60:50")>
    Public Sub Periods_SumTheirRange_AndTheYearBefore(ByVal intPeriod As Integer, ByVal strDate As String, ByVal strExpected As String)
        ' 2: the week of Tue 10 Nov 2026 is 8–14 Nov, of Mon 10 Nov 2025 9–15 Nov (102 on the 15th).
        ' 4: October to December, with 999 of 31 October 2026.
        Dim frm As mFrmMT2302 = StartProgram()
        SetRange(strDate, strDate, intPeriod)
        gFrmプリント範囲.chk1_2.Checked = False
        WithDialogs(Sub() PressKey(frm, 8))
        Assert.Equal(strExpected, String.Join(",", gdtbMain.Rows.Cast(Of DataRow).Select(Function(r) r("TENPO") & ":" & r("BUMON") & ":" & r("D_KOSU") & ":" & r("ZD_KOSU"))))
    End Sub

End Class
