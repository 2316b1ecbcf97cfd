Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection

Public Class SettingsTests

    ''' <summary>
    ''' Presses key 17 on the screen, as the screen raises it, and answers the settings window.
    ''' </summary>
    Private Sub Press設定(ByVal strPrinter As String, ByVal blnOK As Boolean)
        ' The settings window blocks the reflective call below, so the handler can only answer it
        ' from inside that window's own message loop. The timer is started before the call and
        ' checks every 100 ms.
        Using tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub()
                                     ' ToList copies OpenForms first, because clicking a button
                                     ' can close the form and change the collection while it is
                                     ' being looped over.
                                     For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                         If TypeOf frm Is FrmMT2302_設定 Then
                                             ' The timer stops before answering, so a later tick
                                             ' cannot click again while the window is closing.
                                             tmr.Stop()
                                             frm.Controls.OfType(Of ComboBox).First().Text = strPrinter
                                             ' The button captions are full-width text, so the
                                             ' button is picked by its exact caption.
                                             frm.Controls.OfType(Of Button).First(Function(b) b.Text = If(blnOK, "ＯＫ", "キャンセル")).PerformClick()
                                         End If
                                     Next
                                 End Sub
            tmr.Start()
            ' The handler is non-public, so it is reached through reflection with key code 17.
            GetType(mFrmMT2302).GetMethod("gFrmプリント範囲_Out", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mfrm, New Object() {17})
        End Using
    End Sub

    Private mfrm As mFrmMT2302

    <Fact>
    Public Sub 設定_SavesPrinterIntoDefinition_ShownInHeader_ReadAtNextStart()
        File.Delete(IniPath("MT2302_部門仕入詳細表.xml"))
        Try
            mfrm = StartProgram()
            ' StartProgram builds a new Frmプリント範囲, so its definition path must be set again after
            ' each start.
            gFrmプリント範囲.mstr画面定義_File = "\INI\MT2302_部門仕入詳細表.xml"

            Press設定("PRN-A", False)
            ' Cancel must leave the printer name unset, even though the combo box was filled.
            Assert.Equal("", gstrPrinterNm)

            Press設定("PRN-A", True)
            Assert.Equal("PRN-A", gstrPrinterNm)
            ' Index 11 of the header names holds the printer that gets saved.
            Assert.Equal("PRN-A", gFrmプリント範囲.CntHP.mcntHP_NAME(11))

            ' A second start re-reads the definition file written by OK, which proves the printer
            ' was saved.
            mfrm = StartProgram()
            Assert.Equal("PRN-A", gstrPrinterNm)
            Assert.Equal(1, gudt項目Data(1).mintFlag)

            ' Blank goes back to the printer of the initial settings.
            gFrmプリント範囲.mstr画面定義_File = "\INI\MT2302_部門仕入詳細表.xml"
            Press設定("", True)
            Assert.Equal("", gstrPrinterNm)
            Assert.Equal("", gFrmプリント範囲.CntHP.mcntHP_NAME(11))
        Finally
            File.Delete(IniPath("MT2302_部門仕入詳細表.xml"))
        End Try
    End Sub

End Class
