Option Strict Off
Option Explicit On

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

    Public Sub subFkey_Function()
    End Sub
End Class
