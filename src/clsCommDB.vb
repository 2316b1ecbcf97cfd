Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml.Serialization
Imports Npgsql

''' <summary>
''' The settings file, the database connection, the messages and the CSV and PDF file dialogs
''' that every program shares.
''' </summary>
Public Class clsCommDB

    ''' <summary>
    ''' The initial settings INI\初期設定.xml. XmlSerializer writes each field as an element of
    ''' the same name, all as text; the program converts them where it reads them.
    ''' </summary>
    Public Structure Xml初期設定Data
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
        Public Xml下代表示 As String
        Public XmlTotalPage As String
    End Structure

    Public mstrPATH As String = ""
    Public Xml初期設定 As Xml初期設定Data
    Public mcnnMate As New NpgsqlConnection

    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    Public mstrMsg_1 As String = ""

    Public mstrCSV_Write_Title As String = ""
    Public mstrCSV_Write_Path As String = ""
    Public mstrCSV_Write_Name As String = ""
    Public mstrCSV_Write_Filter As String = ""
    Public mstrCSV_Write_Filter_Chk As String = ""
    Public mstrCSV_Write_File_Name As String = ""
    Public mintCSV_Write_Status As Integer
    Public mintPrintSEQ_999 As Integer

    Private mstr初期設定_File As String = "\INI\初期設定.xml"
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Private serializer As XmlSerializer = New XmlSerializer(GetType(Xml初期設定Data))

    ''' <summary>
    ''' Reads the initial settings; False when the file is missing or cannot be read.
    ''' </summary>
    Public Function pfc共通開始() As Boolean
        If File.Exists(mstrPATH & mstr初期設定_File) = False Then
            Return False
        End If
        Try
            Using objStreamReader As New StreamReader(mstrPATH & mstr初期設定_File, Shift_JIS)
                Xml初期設定 = serializer.Deserialize(objStreamReader)
            End Using
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Writes the initial settings back.
    ''' </summary>
    Public Sub psb共通終了()
        Using sw As New StreamWriter(mstrPATH & mstr初期設定_File, False, Shift_JIS)
            serializer.Serialize(sw, Xml初期設定)
        End Using
    End Sub

    ''' <summary>
    ''' Opens mcnnMate with the connection string of the settings; False when it cannot.
    ''' </summary>
    Public Function pfcDBOpen() As Boolean
        Try
            mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
            mcnnMate.Open()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The database's clock as yyyymmdd and hhmmss.
    ''' </summary>
    Public Sub pfcGetSysdate()
        Using cmd As New NpgsqlCommand("SELECT TO_CHAR(LOCALTIMESTAMP, 'YYYYMMDD'), TO_CHAR(LOCALTIMESTAMP, 'HH24MISS')", mcnnMate)
            Using dr As NpgsqlDataReader = cmd.ExecuteReader()
                dr.Read()
                mintSYSDATE = CInt(dr.GetString(0))
                mintSYSDATE_Time = CInt(dr.GetString(1))
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Reads the first message of MSGMF numbered intFrom to intTo into mstrMsg_1; False when
    ''' there is none.
    ''' </summary>
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        mstrMsg_1 = ""
        Using cmd As New NpgsqlCommand("SELECT MSG FROM MSGMF WHERE MSGNO BETWEEN @FROM AND @TO ORDER BY MSGNO", mcnnMate)
            cmd.Parameters.AddWithValue("FROM", intFrom)
            cmd.Parameters.AddWithValue("TO", intTo)
            Dim objMsg As Object = cmd.ExecuteScalar()
            If objMsg Is Nothing OrElse IsDBNull(objMsg) Then
                Return False
            End If
            mstrMsg_1 = CStr(objMsg)
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Filled by the runs issue: the save dialog.
    ''' </summary>
    Public Sub pfcCSV_Write_Main()
        mintCSV_Write_Status = 9
    End Sub

    ''' <summary>
    ''' Filled by the runs issue: writes one text into the chosen file.
    ''' </summary>
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
        Return False
    End Function

End Class
