Option Strict Off
Option Explicit On

Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program as Main does, through mFrmMT2302's own Load, and answers the message
''' boxes it shows.
''' </summary>
Public Module TestHelper

    ''' <summary>
    ''' The texts of the message boxes closed by WithDialogs, in order.
    ''' </summary>
    Public MsgBoxTexts As New List(Of String)

    ''' <summary>
    ''' A new mFrmMT2302 after its Load, over fresh shared objects. The settings file of the
    ''' output folder is put back first. With blnHandle its window is made before Load, as
    ''' Application.Run makes it.
    ''' </summary>
    Public Function StartProgram(Optional ByVal blnHandle As Boolean = False) As mFrmMT2302
        If mcnnMate.State <> ConnectionState.Closed Then mcnnMate.Close()
        mcnnMate = New Npgsql.NpgsqlConnection
        gobjCommDB = New clsCommDB
        gobjTenpo = New clsTenpo : gobjDbnri = New clsDbnri : gobjBunri = New clsBunri
        gobjBumon = New clsBumon : gobjTanto = New clsTanto : gobjSiire = New clsSiire
        gobjMaker = New clsMaker : gobjSyohn = New clsSyohn : gobjKmf = New clsKmf
        gobjClass = New clsClass : gobjRegmf = New clsRegmf : gobjSystm = New clsSystm
        gFrmMs_Get = New FrmMs_Get
        gFrm集計明細 = New Frm集計明細
        gFrmプリント範囲 = New Frmプリント範囲
        gcntFP = gFrmプリント範囲.CntFP
        gdtbMain = New DataTable
        gudtCommandData = New CommandData(5) {}
        System.IO.File.Copy(IniPath("初期設定.xml") & ".orig", IniPath("初期設定.xml"), True)
        Dim frm As New mFrmMT2302
        If blnHandle Then
            Dim hwnd As IntPtr = frm.Handle
        End If
        GetType(mFrmMT2302).GetMethod("mFrmMT2302_Load", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {frm, EventArgs.Empty})
        Return frm
    End Function

    Public Function IniPath(ByVal strName As String) As String
        Return System.IO.Path.Combine(Application.StartupPath, "INI", strName)
    End Function

End Module
