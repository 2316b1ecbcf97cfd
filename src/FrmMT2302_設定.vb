Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Settings of this report (Shift+F5): its printer, kept as Xmlプリンター in the screen
''' definition file. Blank means the printer of the initial settings.
''' </summary>
Public Class FrmMT2302_設定
    Inherits System.Windows.Forms.Form

    Private lblプリンター As New Label
    Private cmbプリンター As New ComboBox
    Private WithEvents btnOK As New Button
    Private btnCancel As New Button

    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Private serializer As XmlSerializer = New XmlSerializer(GetType(mFrmMT2302.XmlData))

    Public Sub New()
        MyBase.New()

        With lblプリンター
            .Text = "プリンター"
            .Location = New Point(12, 19)
            .AutoSize = True
        End With
        With cmbプリンター
            .Location = New Point(90, 16)
            .Width = 300
            .Text = gstrPrinterNm
        End With
        ' The printers the machine knows; a name can be typed as well.
        For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            cmbプリンター.Items.Add(strPrinter)
        Next
        With btnOK
            .Text = "ＯＫ"
            .Location = New Point(234, 52)
        End With
        With btnCancel
            .Text = "キャンセル"
            .Location = New Point(315, 52)
            .DialogResult = DialogResult.Cancel
        End With

        With Me
            .Text = gstrPGMID & "設定"
            .ClientSize = New Size(402, 86)
            .FormBorderStyle = FormBorderStyle.FixedDialog
            .MaximizeBox = False
            .MinimizeBox = False
            .StartPosition = FormStartPosition.CenterScreen
            .AcceptButton = btnOK
            .CancelButton = btnCancel
            .Controls.AddRange(New Control() {lblプリンター, cmbプリンター, btnOK, btnCancel})
        End With
    End Sub

    ''' <summary>
    ''' Writes the printer into the screen definition file and shows it in header slot 11.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim udtXml As mFrmMT2302.XmlData

        Using objStreamReader As New StreamReader(strFile, Shift_JIS)
            udtXml = serializer.Deserialize(objStreamReader)
        End Using
        udtXml.Xmlプリンター = cmbプリンター.Text.Trim()
        Using sw As New StreamWriter(strFile, False, Shift_JIS)
            serializer.Serialize(sw, udtXml)
        End Using

        gstrPrinterNm = udtXml.Xmlプリンター
        With gFrmプリント範囲.CntHP
            .mcntHP_NAME(11) = gstrPrinterNm
            .mcntHP_Disp()
        End With

        Me.DialogResult = DialogResult.OK
    End Sub

End Class
