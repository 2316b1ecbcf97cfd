Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection

Public Class StartTests

    <Fact>
    Public Sub Load_ReadsSettings_Connects_CreatesDefinition_ReadsSystm()
        File.Delete(IniPath("MT2302_部門仕入詳細表.xml"))
        StartProgram()

        Assert.Equal(1, gintIni会社)
        Assert.Equal(99999, gintIni処理店舗)
        Assert.Equal(ConnectionState.Open, gobjCommDB.mcnnMate.State)
        Assert.True(File.Exists(IniPath("MT2302_部門仕入詳細表.xml")))
        Assert.Equal(4, gint期首)
        Assert.Equal(0, gint締日)
        ' Load sets the start date to the current day, written as yyyyMMdd.
        Assert.Equal(Format(Now, "yyyyMMdd"), CStr(gintSTART_Date))
        Assert.Equal(1, gudt項目Data(1).mintFlag)
        Assert.Equal(99999, gudt項目Data(1).mlngInitTo)
        Assert.Equal("サンプル商事", gstrName)

        ' The next start reads the file it wrote back, as Shift_JIS.
        Dim text As String = File.ReadAllText(IniPath("MT2302_部門仕入詳細表.xml"), System.Text.Encoding.GetEncoding("Shift_JIS"))
        ' The file is rewritten in the same encoding with a changed title, and the next start must
        ' show that title.
        File.WriteAllText(IniPath("MT2302_部門仕入詳細表.xml"), text.Replace("部 門 別 仕 入 詳 細 表", "部 門 別 仕 入 一 覧"), System.Text.Encoding.GetEncoding("Shift_JIS"))
        StartProgram()
        Assert.Equal("部 門 別 仕 入 一 覧", gudt項目Data(0).mstrMemo1.TrimEnd)
        File.Delete(IniPath("MT2302_部門仕入詳細表.xml"))
    End Sub

    <Fact>
    Public Sub Load_BrokenDefinition_ShowsMessage90()
        ' The root element is never closed, so the XML cannot be parsed.
        File.WriteAllText(IniPath("MT2302_部門仕入詳細表.xml"), "<XmlData><Xml店舗>x</Xml店舗>")
        Try
            Dim frm As mFrmMT2302 = Nothing
            ' Passing True gives the form a window handle before Load, as at real start-up, and
            ' the dialogs are answered and their texts recorded.
            WithDialogs(Sub() frm = StartProgram(True))
            Assert.Equal(New String() {"画面定義ファイルが読み込めません。"}, MsgBoxTexts.ToArray())
            ' After the failure message the form is disposed rather than left open.
            Assert.True(frm.IsDisposed)

            ' A file that another program holds open cannot be opened: the same message.
            Using fs As New FileStream(IniPath("MT2302_部門仕入詳細表.xml"), FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                WithDialogs(Sub() frm = StartProgram(True))
            End Using
            Assert.Equal(New String() {"画面定義ファイルが読み込めません。"}, MsgBoxTexts.ToArray())
            Assert.True(frm.IsDisposed)
        Finally
            File.Delete(IniPath("MT2302_部門仕入詳細表.xml"))
        End Try
    End Sub

End Class
