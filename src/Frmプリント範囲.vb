Option Strict Off
Option Explicit On

Imports System.Globalization
Imports Npgsql

''' <summary>
''' The print-range input screen: the From/To inputs, the check and radio groups, the header
''' panel CntHP and the function-key panel CntFP.
''' </summary>
Public Class Frmプリント範囲
    Inherits System.Windows.Forms.Form

    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    Public Event Frmプリント範囲_ShownGo()

    Public gudtCommandData() As CommandData
    Public gudtチェックボックス項目Data() As ボックス項目Data
    Public gudtラジオボックス項目Data() As ボックス項目Data
    Public gudt項目Data() As 項目Data
    Public mstr画面定義_File As String = ""
    Public mblnChk_Cancel As Boolean
    Public mblnERR_On As Boolean
    Public glngIni担当者 As Long
    Public mcnnMate As NpgsqlConnection
    Public gobjCommDB As clsCommDB
    Public Fkey(24) As Boolean

    Public CntHP As New CntHP
    Public CntFP As New CntFP
    Public lbl年月 As New System.Windows.Forms.Label
    Public chk1_1 As New System.Windows.Forms.CheckBox
    Public chk1_2 As New System.Windows.Forms.CheckBox
    Public rbn1_1 As New System.Windows.Forms.RadioButton
    Public rbn1_2 As New System.Windows.Forms.RadioButton
    Public rbn2_1 As New System.Windows.Forms.RadioButton
    Public rbn2_2 As New System.Windows.Forms.RadioButton
    Public rbn2_3 As New System.Windows.Forms.RadioButton
    Public rbn2_4 As New System.Windows.Forms.RadioButton
    Public rbn2_5 As New System.Windows.Forms.RadioButton
    Public rbn2_6 As New System.Windows.Forms.RadioButton
    Public WithEvents txt店舗From As New NnsTextBox.NnsTextBox
    Public WithEvents txt店舗To As New NnsTextBox.NnsTextBox
    Public WithEvents txt年月From As New NnsTextBox.NnsTextBox
    Public WithEvents txt年月To As New NnsTextBox.NnsTextBox
    Public WithEvents txt日付From As New NnsTextBox.NnsTextBox
    Public WithEvents txt日付To As New NnsTextBox.NnsTextBox
    Public WithEvents txt大分類From As New NnsTextBox.NnsTextBox
    Public WithEvents txt大分類To As New NnsTextBox.NnsTextBox
    Public WithEvents txt分類From As New NnsTextBox.NnsTextBox
    Public WithEvents txt分類To As New NnsTextBox.NnsTextBox
    Public WithEvents txt部門From As New NnsTextBox.NnsTextBox
    Public WithEvents txt部門To As New NnsTextBox.NnsTextBox
    Public WithEvents txt仕入先From As New NnsTextBox.NnsTextBox
    Public WithEvents txt仕入先To As New NnsTextBox.NnsTextBox
    Public WithEvents txtメーカーFrom As New NnsTextBox.NnsTextBox
    Public WithEvents txtメーカーTo As New NnsTextBox.NnsTextBox
    Public WithEvents txtクラスFrom As New NnsTextBox.NnsTextBox
    Public WithEvents txtクラスTo As New NnsTextBox.NnsTextBox
    Public WithEvents txt商品From As New NnsTextBox.NnsTextBox
    Public WithEvents txt商品To As New NnsTextBox.NnsTextBox
    Public WithEvents txt担当者From As New NnsTextBox.NnsTextBox
    Public WithEvents txt担当者To As New NnsTextBox.NnsTextBox
    Public WithEvents txt得意先From As New NnsTextBox.NnsTextBox
    Public WithEvents txt得意先To As New NnsTextBox.NnsTextBox
    Public WithEvents txt委託From As New NnsTextBox.NnsTextBox
    Public WithEvents txt委託To As New NnsTextBox.NnsTextBox
    Public WithEvents txtレポートFrom As New NnsTextBox.NnsTextBox
    Public WithEvents txtレポートTo As New NnsTextBox.NnsTextBox
    Public WithEvents txtレジFrom As New NnsTextBox.NnsTextBox
    Public WithEvents txtレジTo As New NnsTextBox.NnsTextBox
    Public WithEvents txt品番From As New NnsTextBox.NnsTextBox
    Public WithEvents txt品番to As New NnsTextBox.NnsTextBox
    Public WithEvents txtカラーFrom As New NnsTextBox.NnsTextBox
    Public WithEvents txtカラーTo As New NnsTextBox.NnsTextBox
    Public WithEvents txtサイズFrom As New NnsTextBox.NnsTextBox
    Public WithEvents txtサイズTo As New NnsTextBox.NnsTextBox
    Public WithEvents txt季節From As New NnsTextBox.NnsTextBox
    Public WithEvents txt季節To As New NnsTextBox.NnsTextBox
    Public WithEvents txt年月日From As New NnsTextBox.NnsTextBox
    Public WithEvents txt年月日To As New NnsTextBox.NnsTextBox
    Public WithEvents txt年月日２From As New NnsTextBox.NnsTextBox
    Public WithEvents txt年月日２To As New NnsTextBox.NnsTextBox
    Public WithEvents txt年月日３From As New NnsTextBox.NnsTextBox
    Public WithEvents txt年月日３To As New NnsTextBox.NnsTextBox
    Public WithEvents txt年月日４From As New NnsTextBox.NnsTextBox
    Public WithEvents txt年月日４To As New NnsTextBox.NnsTextBox

    ''' <summary>
    ''' The name label, From box, "～" and To box of rows 1–15 of gudt項目Data, by row number.
    ''' </summary>
    Private mlblName(15) As System.Windows.Forms.Label
    Private mtxtFrom() As NnsTextBox.NnsTextBox
    Private mlblKara(15) As System.Windows.Forms.Label
    Private mtxtTo() As NnsTextBox.NnsTextBox
    Private mgbxChk1 As New System.Windows.Forms.GroupBox
    Private mgbxRbn1 As New System.Windows.Forms.GroupBox
    Private mgbxRbn2 As New System.Windows.Forms.GroupBox
    Private mctlChk1() As System.Windows.Forms.ButtonBase
    Private mctlRbn1() As System.Windows.Forms.ButtonBase
    Private mctlRbn2() As System.Windows.Forms.ButtonBase

    Public Sub New()
        MyBase.New()

        Dim intI As Integer

        Me.ClientSize = New Size(1010, 700)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.ControlBox = False
        Me.KeyPreview = True
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.BackColor = Color.FromArgb(224, 224, 224)

        mtxtFrom = New NnsTextBox.NnsTextBox() {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From, txt仕入先From, txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From, txtレポートFrom, txtレジFrom}
        mtxtTo = New NnsTextBox.NnsTextBox() {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To, txt仕入先To, txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To, txtレポートTo, txtレジTo}
        mctlChk1 = New System.Windows.Forms.ButtonBase() {chk1_1, chk1_2}
        mctlRbn1 = New System.Windows.Forms.ButtonBase() {rbn1_1, rbn1_2}
        mctlRbn2 = New System.Windows.Forms.ButtonBase() {rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6}

        CntHP.Location = New Point(0, 0)
        CntFP.Location = New Point(0, 560)
        CntHP.TabStop = False
        CntFP.TabStop = False
        Me.Controls.Add(CntHP)
        Me.Controls.Add(CntFP)
        For intI = 1 To 15
            mlblName(intI) = If(intI = 2, lbl年月, New System.Windows.Forms.Label)
            mlblName(intI).AutoSize = True
            mlblKara(intI) = New System.Windows.Forms.Label With {.Text = "～", .AutoSize = True}
            mtxtFrom(intI).Tag = intI
            mtxtTo(intI).Tag = intI
            AddHandler mtxtFrom(intI).Enter, AddressOf txt_Enter
            AddHandler mtxtTo(intI).Enter, AddressOf txt_Enter
            AddHandler mtxtFrom(intI).Leave, AddressOf txt_Leave
            AddHandler mtxtTo(intI).Leave, AddressOf txt_Leave
            Me.Controls.AddRange(New Control() {mlblName(intI), mtxtFrom(intI), mlblKara(intI), mtxtTo(intI)})
        Next
        mgbxChk1.Controls.AddRange(mctlChk1)
        mgbxRbn1.Controls.AddRange(mctlRbn1)
        mgbxRbn2.Controls.AddRange(mctlRbn2)
        Me.Controls.AddRange(New Control() {mgbxChk1, mgbxRbn1, mgbxRbn2})
        AddHandler CntFP.cntFP_Click, AddressOf subKey_Push
        AddHandler rbn2_6.CheckedChanged, AddressOf rbn2_6_CheckedChanged
    End Sub

    ''' <summary>
    ''' Lays the screen out from the definition and puts the starting values in.
    ''' </summary>
    Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim intI As Integer

        ' The 担当者 that key 1 hands back starts as the one of the settings.
        glngIni担当者 = modGlobal.glngIni担当者

        For intI = 1 To 15
            With gudt項目Data(intI)
                mlblName(intI).Text = .mstrName.Trim
                mlblName(intI).Location = New Point(.mintPosX, .mintPosY + 3)
                mlblName(intI).Visible = (.mintFlag = 1)
                mtxtFrom(intI).Bounds = New Rectangle(.mintPosX + 130, .mintPosY, .mintNnsMaxByte * 9 + 14, 22)
                mtxtFrom(intI).MaxLength = .mintNnsMaxByte
                mtxtFrom(intI).TabIndex = .mintIndex * 2
                mtxtFrom(intI).TabStop = (.mintTabStop = 1)
                mtxtFrom(intI).Visible = (.mintFlag = 1)
                mlblKara(intI).Location = New Point(mtxtFrom(intI).Right + 4, .mintPosY + 3)
                mtxtTo(intI).Bounds = New Rectangle(mtxtFrom(intI).Right + 26, .mintPosY, mtxtFrom(intI).Width, 22)
                mtxtTo(intI).MaxLength = .mintNnsMaxByte
                mtxtTo(intI).TabIndex = .mintIndex * 2 + 1
                mtxtTo(intI).TabStop = (.mintTabStop = 1)
                mtxtTo(intI).Visible = (.mintFlag = 1 And .mintToTxtFlag = 1)
                mlblKara(intI).Visible = mtxtTo(intI).Visible
            End With
        Next

        ' A terminal bound to one store keeps that store and shows no store To.
        If gintIni処理店舗 <> 99999 Then
            txt店舗From.Enabled = False
            txt店舗To.Visible = False
            mlblKara(1).Visible = False
        End If

        Call subBox_Set(mgbxChk1, gudtチェックボックス項目Data(1), mctlChk1)
        Call subBox_Set(mgbxRbn1, gudtラジオボックス項目Data(1), mctlRbn1)
        Call subBox_Set(mgbxRbn2, gudtラジオボックス項目Data(2), mctlRbn2)

        Call sub初期値設定()

    End Sub

    Private Sub Frmプリント範囲_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        RaiseEvent Frmプリント範囲_ShownGo()
    End Sub

    ''' <summary>
    ''' Shows a check or radio group and its options as the definition says.
    ''' </summary>
    Private Sub subBox_Set(ByVal gbx As System.Windows.Forms.GroupBox, ByVal udtBox As ボックス項目Data, ByVal ctlBox() As System.Windows.Forms.ButtonBase)

        Dim intI As Integer

        With udtBox
            gbx.Text = .mstrGbxNm.Trim
            gbx.Bounds = New Rectangle(.mintLocationX, .mintLocationY, .mintSizeWidth, .mintSizeHeight)
            gbx.Visible = (.mintFlag = 1)

            Dim blnFlag() As Boolean = {.mblnchkNm1Flag, .mblnchkNm2Flag, .mblnchkNm3Flag, .mblnchkNm4Flag, .mblnchkNm5Flag, .mblnchkNm6Flag}
            Dim intX() As Integer = {.mintchkNm1_X, .mintchkNm2_X, .mintchkNm3_X, .mintchkNm4_X, .mintchkNm5_X, .mintchkNm6_X}
            Dim intY() As Integer = {.mintchkNm1_Y, .mintchkNm2_Y, .mintchkNm3_Y, .mintchkNm4_Y, .mintchkNm5_Y, .mintchkNm6_Y}
            Dim strNm() As String = {.mstrchkNm1, .mstrchkNm2, .mstrchkNm3, .mstrchkNm4, .mstrchkNm5, .mstrchkNm6}

            For intI = 0 To ctlBox.Length - 1
                ctlBox(intI).Location = New Point(intX(intI), intY(intI))
                ctlBox(intI).Text = strNm(intI).Trim
                ctlBox(intI).AutoSize = True
                ctlBox(intI).Visible = blnFlag(intI)
            Next
        End With

    End Sub

    ''' <summary>
    ''' Ticks the options of a group as its mblnchkNmN_Chk say.
    ''' </summary>
    Private Sub subBox_Chk(ByVal udtBox As ボックス項目Data, ByVal ctlBox() As System.Windows.Forms.ButtonBase)

        Dim intI As Integer

        With udtBox
            Dim blnChk() As Boolean = {.mblnchkNm1_Chk, .mblnchkNm2_Chk, .mblnchkNm3_Chk, .mblnchkNm4_Chk, .mblnchkNm5_Chk, .mblnchkNm6_Chk}

            For intI = 0 To ctlBox.Length - 1
                If TypeOf ctlBox(intI) Is System.Windows.Forms.CheckBox Then
                    CType(ctlBox(intI), System.Windows.Forms.CheckBox).Checked = blnChk(intI)
                ElseIf blnChk(intI) Then
                    CType(ctlBox(intI), System.Windows.Forms.RadioButton).Checked = True
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Every input back to its starting value; no message, no error. Code boxes start at
    ''' mlngInitFrom and mlngInitTo, 年月 and 日付 at the system date.
    ''' </summary>
    Private Sub sub初期値設定()

        Dim intI As Integer

        For intI = 1 To 15
            mtxtFrom(intI).Text = CStr(gudt項目Data(intI).mlngInitFrom)
            mtxtTo(intI).Text = CStr(gudt項目Data(intI).mlngInitTo)
        Next
        txt年月From.Text = Format(gintSTART_Date \ 100, "0000/00")
        txt年月To.Text = txt年月From.Text
        txt日付From.Text = Format(gintSTART_Date, "0000/00/00")
        txt日付To.Text = txt日付From.Text
        If gintIni処理店舗 <> 99999 Then
            txt店舗From.Text = CStr(gintIni処理店舗)
        End If

        Call subBox_Chk(gudtチェックボックス項目Data(1), mctlChk1)
        Call subBox_Chk(gudtラジオボックス項目Data(1), mctlRbn1)
        Call subBox_Chk(gudtラジオボックス項目Data(2), mctlRbn2)
        Call sub日付To_Disp()

        mblnERR_On = False
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)

    End Sub

    ''' <summary>
    ''' The date To is shown only for 期間指定; the other periods take one base date.
    ''' </summary>
    Private Sub sub日付To_Disp()
        txt日付To.Visible = (gudt項目Data(3).mintFlag = 1 And rbn2_6.Checked)
        mlblKara(3).Visible = txt日付To.Visible
    End Sub

    Private Sub rbn2_6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Call sub日付To_Disp()
    End Sub

    Private Sub txt_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        ' An input error stays on the panel until it is mended.
        If mblnERR_On = False Then
            CntFP.mcntFPstrMsg = gudt項目Data(CInt(CType(sender, Control).Tag)).mstrMemo1.Trim
            CntFP.cntsubFP_Disp(5)
        End If
    End Sub

    Private Sub txt_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Call sub入力チェック()
    End Sub

    ''' <summary>
    ''' Sets mblnERR_On: True, with message 12 after the name of the first wrong input, when a
    ''' shown code box is not a whole number, a date box holds no date, or a From is above its To.
    ''' </summary>
    Private Sub sub入力チェック()

        Dim intI As Integer

        mblnERR_On = False
        For intI = 1 To 15
            If fnc項目チェック(intI) = False Then
                mblnERR_On = True
                If gobjCommDB.FncGET_MSG(12, 12) = True Then
                    CntFP.mcntFPstrMsg = gudt項目Data(intI).mstrNoteContents.Trim & "：" & gobjCommDB.mstrMsg_1
                End If
                CntFP.cntsubFP_Disp(5)
                Exit Sub
            End If
        Next

    End Sub

    Private Function fnc項目チェック(ByVal intI As Integer) As Boolean

        Dim strFrom As String = mtxtFrom(intI).Text
        Dim strTo As String = mtxtTo(intI).Text
        Dim lngFrom As Long
        Dim lngTo As Long
        Dim datFrom As Date
        Dim datTo As Date

        If mtxtFrom(intI).Visible = False Then
            Return True
        End If

        ' 年月 and 日付 hold yyyy/MM and yyyy/MM/dd, the other boxes digits.
        If intI = 2 Or intI = 3 Then
            If intI = 2 Then
                strFrom = strFrom & "/01"
                strTo = strTo & "/01"
            End If
            If Date.TryParseExact(strFrom, "yyyy/MM/dd", CultureInfo.InvariantCulture, DateTimeStyles.None, datFrom) = False Then
                Return False
            End If
            If mtxtTo(intI).Visible Then
                Return Date.TryParseExact(strTo, "yyyy/MM/dd", CultureInfo.InvariantCulture, DateTimeStyles.None, datTo) AndAlso datFrom <= datTo
            End If
        Else
            If Long.TryParse(strFrom, NumberStyles.None, CultureInfo.InvariantCulture, lngFrom) = False Then
                Return False
            End If
            If mtxtTo(intI).Visible Then
                Return Long.TryParse(strTo, NumberStyles.None, CultureInfo.InvariantCulture, lngTo) AndAlso lngFrom <= lngTo
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Applies Fkey(1–24) to the key panel.
    ''' </summary>
    Public Sub subFkey_Function()

        Dim intI As Integer

        For intI = 1 To 24
            CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
        Next
        CntFP.cntsubFP_Disp(1)

    End Sub

    ''' <summary>
    ''' F1–F12 are keys 1–12, Shift+F1 to Shift+F12 keys 13–24.
    ''' </summary>
    Private Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            e.Handled = True
            Call subKey_Push(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
        End If
    End Sub

    ''' <summary>
    ''' A key acts only while its Fkey is True: 3 resets the inputs, 13 asks for the 担当者, every
    ''' other key checks the inputs and is handed on as Frmプリント範囲_Out.
    ''' </summary>
    Private Sub subKey_Push(ByVal intKey As Integer)

        If Fkey(intKey) = False Then
            Exit Sub
        End If

        Select Case intKey
            Case 3
                Call sub初期値設定()
            Case 13
                Call sub担当者入力()
            Case Else
                Call sub入力チェック()
                RaiseEvent Frmプリント範囲_Out(intKey)
        End Select

    End Sub

    ''' <summary>
    ''' Asks for a 担当者 code. A code of TANTO for the company becomes glngIni担当者 and header slot
    ''' 8; any other is refused with message 11.
    ''' </summary>
    Private Sub sub担当者入力()

        Dim frm As New System.Windows.Forms.Form
        Dim txt As New NnsTextBox.NnsTextBox
        Dim btn As New System.Windows.Forms.Button
        Dim lng担当者 As Long

        txt.Bounds = New Rectangle(12, 12, 80, 22)
        txt.MaxLength = 5
        btn.Bounds = New Rectangle(104, 10, 60, 26)
        btn.Text = "OK"
        btn.DialogResult = System.Windows.Forms.DialogResult.OK
        With frm
            .Text = "担当者"
            .ClientSize = New Size(176, 46)
            .FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            .StartPosition = FormStartPosition.CenterParent
            .Controls.AddRange(New Control() {txt, btn})
            .AcceptButton = btn
        End With
        If frm.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        If Long.TryParse(txt.Text, NumberStyles.None, CultureInfo.InvariantCulture, lng担当者) AndAlso fnc担当者_Chk(lng担当者) Then
            glngIni担当者 = lng担当者
            CntHP.mcntHP_NAME(8) = Format(lng担当者, "00000")
            CntHP.mcntHP_Disp()
            CntFP.mcntFPstrMsg = ""
        ElseIf gobjCommDB.FncGET_MSG(11, 11) = True Then
            CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
        End If
        CntFP.cntsubFP_Disp(5)

    End Sub

    Private Function fnc担当者_Chk(ByVal lng担当者 As Long) As Boolean
        Using cmd As New NpgsqlCommand("SELECT COUNT(*) FROM TANTO WHERE KAISYA = @KAISYA AND TANTO = @TANTO", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
            cmd.Parameters.AddWithValue("TANTO", CInt(lng担当者))
            Return CLng(cmd.ExecuteScalar()) > 0
        End Using
    End Function
End Class
