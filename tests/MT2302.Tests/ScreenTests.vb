Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices

''' <summary>
''' The print-range screen as mFrmMT2302_Shown shows it: each test acts from a timer while the
''' dialog is up, and F1 then closes it.
''' </summary>
Public Class ScreenTests

    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    Private Const Msg12 As String = "入力に誤りがあります。"
    Private Const Msg17 As String = "実行条件が正しくありません。"

    ''' <summary>
    ''' Starts the program with the command line strArg, calls before, runs mFrmMT2302_Shown and
    ''' act while the screen is up, then presses F1. Returns the host form.
    ''' </summary>
    Private Function RunScreen(ByVal strArg As String, ByVal act As Action(Of Frmプリント範囲), Optional ByVal before As Action(Of mFrmMT2302) = Nothing) As mFrmMT2302
        ' The period a former start picked would stay ticked in the shared definition.
        gudtラジオボックス項目Data = New ボックス項目Data(3) {}
        Dim frm As mFrmMT2302 = StartProgram()
        GetType(mFrmMT2302).GetMethod("subＣｏｍｍａｎｄ項目定義変換処理", Flags).Invoke(frm, New Object() {Split(strArg, ",")})
        If before IsNot Nothing Then before(frm)
        Dim scr As Frmプリント範囲 = gFrmプリント範囲
        Dim exc As ExceptionDispatchInfo = Nothing
        Using tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub()
                                     tmr.Stop()
                                     Try
                                         act(scr)
                                         Key(scr, Keys.F1)
                                     Catch ex As Exception
                                         exc = ExceptionDispatchInfo.Capture(ex)
                                     Finally
                                         If scr.Visible Then scr.Close()
                                     End Try
                                 End Sub
            tmr.Start()
            GetType(mFrmMT2302).GetMethod("mFrmMT2302_Shown", Flags).Invoke(frm, New Object() {frm, EventArgs.Empty})
        End Using
        If exc IsNot Nothing Then exc.Throw()
        Return frm
    End Function

    ''' <summary>
    ''' Presses a key on the screen as the keyboard does.
    ''' </summary>
    Private Sub Key(ByVal scr As Frmプリント範囲, ByVal keyData As Keys)
        GetType(Control).GetMethod("OnKeyDown", Flags).Invoke(scr, New Object() {New KeyEventArgs(keyData)})
    End Sub

    ''' <summary>
    ''' Types a value into a box and moves on to the next one, as the user does.
    ''' </summary>
    Private Sub TypeIn(ByVal txt As TextBox, ByVal strText As String, ByVal txtNext As TextBox)
        txt.Focus()
        Application.DoEvents()
        txt.Text = strText
        txtNext.Focus()
        Application.DoEvents()
    End Sub

    Private Function PanelMsg(ByVal scr As Frmプリント範囲) As String
        Return scr.CntFP.Controls(0).Text
    End Function

    <Fact>
    Public Sub Shown_ShowsCaptionHeaderKeysAndDefaults()
        RunScreen("", Sub(scr)
                          Assert.Equal("MT2302部門別仕入詳細表", scr.Text)
                          Assert.Equal(New String() {"部 門 別 仕 入 詳 細 表", "サンプル商事", gstrVER, "店舗番号:", "1", "端末番号:", "1", "担当者:", "00001"},
                                       scr.CntHP.Controls.Cast(Of Control).Take(9).Select(Function(c) c.Text).ToArray())
                          ' Shown switches F3, Shift+F1 and Shift+F5 on besides the keys of the panel settings.
                          Assert.Equal(New String() {"F1 終了", "F3 中止", "F5 表示", "F6 即印字", "F7 ＰＤＦ", "F8 ＣＳＶ", "F1  担当者", "F5  設定"},
                                       scr.CntFP.Controls.OfType(Of Button).Where(Function(b) b.Enabled).Select(Function(b) b.Text.Replace(vbCrLf, " ")).ToArray())
                          Assert.Equal({"0", "99999", Now.ToString("yyyy/MM"), Now.ToString("yyyy/MM"), Now.ToString("yyyy/MM/dd")},
                                       {scr.txt店舗From.Text, scr.txt店舗To.Text, scr.txt年月From.Text, scr.txt年月To.Text, scr.txt日付From.Text})
                          For Each txt As TextBox In {scr.txt大分類To, scr.txt分類To, scr.txt部門To}
                              Assert.Equal("9999", txt.Text)
                          Next
                          Assert.True(scr.lbl年月.Visible)
                          Assert.False(scr.txt仕入先From.Visible)
                          Assert.Equal("プリント店舗", scr.chk1_1.Parent.Text)
                          Assert.True(scr.chk1_1.Checked And scr.chk1_2.Checked)
                          Assert.Equal("プリント明細", scr.rbn1_1.Parent.Text)
                          Assert.True(scr.rbn1_1.Checked)
                          Assert.Equal("期間指定", scr.rbn2_1.Parent.Text)
                          Assert.Equal(New String() {"日 次", "週", "月　次", "４半期", "年　次", "期間指定"},
                                       scr.rbn2_1.Parent.Controls.Cast(Of Control).Where(Function(c) c.Visible).Select(Function(c) c.Text).ToArray())
                      End Sub)

        ' A terminal bound to store 1 keeps that store, shows no store To and prints no store total.
        RunScreen("", Sub(scr)
                          Assert.Equal("1", scr.txt店舗From.Text)
                          Assert.False(scr.txt店舗From.Enabled)
                          Assert.False(scr.txt店舗To.Visible)
                          Assert.True(scr.chk1_1.Checked)
                          Assert.False(scr.chk1_2.Checked)
                          ' Frmプリント範囲_ShownGo reached the host, which drops the store To from the report.
                          Assert.Equal(0, scr.gudt項目Data(1).mintToTxtFlag)
                      End Sub, Sub(frm) gintIni処理店舗 = 1)
    End Sub

    <Fact>
    Public Sub CommandLine_PicksPeriod_DateToOnlyFor期間指定()
        For Each strCase As String() In {({"1", "1"}), ({"2", "2"}), ({"3", "3"}), ({"4", "4"}), ({"5", "5"}), ({"6", "6"}), ({"0", "6"}), ({"7", "6"}), ({"x", "6"}), ({"", "6"})}
            RunScreen(strCase(0), Sub(scr)
                                      Dim rbns() As RadioButton = {scr.rbn2_1, scr.rbn2_2, scr.rbn2_3, scr.rbn2_4, scr.rbn2_5, scr.rbn2_6}
                                      Assert.Equal(CInt(strCase(1)), Array.FindIndex(rbns, Function(r) r.Checked) + 1)
                                      Assert.Equal(strCase(1) = "6", scr.txt日付To.Visible)
                                  End Sub)
        Next

        ' Choosing the period on screen shows and hides the To date.
        RunScreen("1", Sub(scr)
                           scr.rbn2_6.Checked = True
                           Assert.True(scr.txt日付To.Visible)
                           scr.rbn2_3.Checked = True
                           Assert.False(scr.txt日付To.Visible)
                       End Sub)
    End Sub

    <Fact>
    Public Sub ShiftF1_Takes担当者OfTANTO_F1ClosesAndSavesIt()
        Dim scrShown As Frmプリント範囲 = Nothing
        ' The host is shown in the program, so its Close raises FormClosed.
        Dim frm As mFrmMT2302 = RunScreen("", Sub(scr)
                                                  scrShown = scr
                                                  Answer("7")
                                                  Key(scr, Keys.Shift Or Keys.F1)
                                                  Assert.Equal("入力された担当者は登録されていません。", PanelMsg(scr))
                                                  Assert.Equal("00001", scr.CntHP.Controls(8).Text)

                                                  Answer("42")
                                                  Key(scr, Keys.Shift Or Keys.F1)
                                                  Assert.Equal("00042", scr.CntHP.Controls(8).Text)
                                                  Assert.Equal("", PanelMsg(scr))
                                              End Sub, Sub(f) f.Handle.ToInt64())
        Assert.False(scrShown.Visible)
        Assert.True(frm.IsDisposed)
        Assert.Contains("<Xml担当者>00042</Xml担当者>", File.ReadAllText(IniPath("初期設定.xml"), System.Text.Encoding.GetEncoding("Shift_JIS")))
    End Sub

    ''' <summary>
    ''' Answers the next 担当者 question with strCode.
    ''' </summary>
    Private Sub Answer(ByVal strCode As String)
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = "担当者")
                                 If frm Is Nothing Then Exit Sub
                                 tmr.Dispose()
                                 frm.Controls.OfType(Of TextBox).First().Text = strCode
                                 CType(frm.AcceptButton, Button).PerformClick()
                             End Sub
        tmr.Start()
    End Sub

    <Fact>
    Public Sub F3_PutsInputsBack()
        RunScreen("", Sub(scr)
                          TypeIn(scr.txt店舗From, "5", scr.txt部門To)
                          ' The focused input tells what it wants.
                          Assert.Equal("部門を設定してください。　０－９９９９", PanelMsg(scr))
                          TypeIn(scr.txt部門To, "a", scr.txt店舗From)
                          scr.chk1_2.Checked = False
                          scr.rbn2_1.Checked = True
                          Assert.True(scr.mblnERR_On)

                          Key(scr, Keys.F3)
                          Assert.Equal({"0", "9999"}, {scr.txt店舗From.Text, scr.txt部門To.Text})
                          Assert.True(scr.chk1_2.Checked And scr.rbn2_6.Checked)
                          Assert.False(scr.mblnERR_On)
                          Assert.Equal("", PanelMsg(scr))
                      End Sub)
    End Sub

    <Fact>
    Public Sub InputErrors_NameTheInput_F5ShowsMessage17()
        RunScreen("", Sub(scr)
                          ' A letter, a From above its To, a day that does not exist, a To date before its From.
                          For Each objCase As Object() In {({scr.txt大分類From, "a", "大分類"}), ({scr.txt部門From, "10000", "部門"}),
                                                           ({scr.txt日付From, "2024/02/30", "日付"}), ({scr.txt日付To, "2000/01/01", "日付"})}
                              TypeIn(objCase(0), objCase(1), scr.txt店舗From)
                              Assert.True(scr.mblnERR_On)
                              Assert.Equal(objCase(2) & "：" & Msg12, PanelMsg(scr))
                              Key(scr, Keys.F5)
                              Assert.Equal(Msg17, PanelMsg(scr))
                              Key(scr, Keys.F3)
                          Next

                          ' A box the definition hides is not checked.
                          scr.txt仕入先From.Text = "a"
                          scr.chk1_1.Checked = False
                          scr.chk1_2.Checked = False
                          Key(scr, Keys.F5)
                          Assert.False(scr.mblnERR_On)
                          Assert.Equal(Msg17, PanelMsg(scr))
                      End Sub)
    End Sub

End Class
