Option Strict Off
Option Explicit On

Imports System.Reflection

''' <summary>
''' Fills the print-range screen and raises its keys, answering the dialogs a run opens.
''' </summary>
Public Module RunHelper

    Private Const F As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' Sets the boxes of the print-range screen as a user would: every store, class and
    ''' department, the dates, 個別店舗 and 店舗合計 ticked, 部門別 and the period option.
    ''' </summary>
    Public Sub SetRange(ByVal strFrom As String, ByVal strTo As String, Optional ByVal intPeriod As Integer = 6)
        With gFrmプリント範囲
            ' The definition, as Shown hands it to the screen.
            .gudt項目Data = gudt項目Data
            .txt店舗From.Text = "0" : .txt店舗To.Text = "99999"
            .txt大分類From.Text = "0" : .txt大分類To.Text = "9999"
            .txt分類From.Text = "0" : .txt分類To.Text = "9999"
            .txt部門From.Text = "0" : .txt部門To.Text = "9999"
            .txt日付From.Text = strFrom : .txt日付To.Text = strTo
            .chk1_1.Checked = True : .chk1_2.Checked = True
            .rbn1_1.Checked = True
            Dim rbn() As RadioButton = {.rbn2_1, .rbn2_2, .rbn2_3, .rbn2_4, .rbn2_5, .rbn2_6}
            For intI As Integer = 0 To 5
                rbn(intI).Checked = (intI = intPeriod - 1)
            Next
        End With
    End Sub

    ''' <summary>
    ''' mFrmMT2302's handler of a key of the print-range screen.
    ''' </summary>
    Public Sub PressKey(ByVal frm As mFrmMT2302, ByVal intKey As Integer)
        GetType(mFrmMT2302).GetMethod("gFrmプリント範囲_Out", F).Invoke(frm, New Object() {intKey})
    End Sub

    ''' <summary>
    ''' Runs act while a timer answers what it opens: a message box is kept in MsgBoxTexts and
    ''' accepted (OK) or closed, a save dialog gets the next of strFiles (none left cancels it),
    ''' a preview is kept in PreviewDocument and closed.
    ''' </summary>
    Public PreviewDocument As DataDynamics.ActiveReports.Document.Document

    Public Sub WithDialogs(ByVal act As Action, ByVal ParamArray strFiles() As String)
        Dim quFiles As New Queue(Of String)(strFiles)
        Dim lstDone As New List(Of Form)
        Dim dicSeen As New Dictionary(Of Form, Integer)
        MsgBoxTexts.Clear()
        Using tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub()
                                     For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                         If lstDone.Contains(frm) Then Continue For
                                         Select Case frm.GetType().Name
                                             Case "MessageBoxForm"
                                                 lstDone.Add(frm)
                                                 MsgBoxTexts.Add(CStr(frm.GetType().GetField("msgbox_text", F).GetValue(frm)))
                                                 ' Mono's overwrite prompt asks OK or Cancel.
                                                 If CInt(frm.GetType().GetField("msgbox_buttons", F).GetValue(frm)) = MessageBoxButtons.OKCancel Then
                                                     frm.GetType().GetMethod("OkClick", F).Invoke(frm, New Object() {frm, EventArgs.Empty})
                                                 Else
                                                     frm.Close()
                                                 End If
                                             Case "mFrmRptPrint"
                                                 ' The preview: its pages are kept, then it is closed.
                                                 Dim vwrOut As DataDynamics.ActiveReports.Viewer = frm.Controls.OfType(Of DataDynamics.ActiveReports.Viewer).FirstOrDefault()
                                                 If vwrOut Is Nothing Then Continue For
                                                 lstDone.Add(frm)
                                                 PreviewDocument = vwrOut.Document
                                                 frm.Close()
                                             Case "DialogForm"
                                                 ' Mono lists the folder on a thread that fails when the
                                                 ' dialog closes before it is done: give it half a second.
                                                 dicSeen(frm) = If(dicSeen.ContainsKey(frm), dicSeen(frm), 0) + 1
                                                 If dicSeen(frm) < 5 Then Continue For
                                                 lstDone.Add(frm)
                                                 Dim dlg As Object = frm.GetType().GetField("owner", F).GetValue(frm)
                                                 Dim strFile As String = If(quFiles.Count > 0, quFiles.Dequeue(), Nothing)
                                                 Dim btn As Button = GetType(FileDialog).GetField(If(strFile Is Nothing, "cancelButton", "openSaveButton"), F).GetValue(dlg)
                                                 If strFile IsNot Nothing Then CType(GetType(FileDialog).GetField("fileNameComboBox", F).GetValue(dlg), ComboBox).Text = strFile
                                                 ' Posted, so that an overwrite prompt it opens meets the next tick.
                                                 frm.BeginInvoke(New MethodInvoker(AddressOf btn.PerformClick))
                                         End Select
                                     Next
                                 End Sub
            tmr.Start()
            act()
        End Using
    End Sub

End Module
