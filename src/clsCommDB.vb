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
    ''' The save dialog: titled mstrCSV_Write_Title, opening in mstrCSV_Write_Path with the name
    ''' mstrCSV_Write_Name and the filter mstrCSV_Write_Filter; a name without the extension
    ''' mstrCSV_Write_Filter_Chk gets it. Sets mstrCSV_Write_File_Name, mstrCSV_Write_Path (the
    ''' chosen folder) and mintCSV_Write_Status: 0 chosen and writable, 1 cancelled, 2 the file
    ''' cannot be opened for writing (in use elsewhere), 9 anything else.
    ''' </summary>
    Public Sub pfcCSV_Write_Main()
        mstrCSV_Write_File_Name = ""
        Try
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 1
                    Exit Sub
                End If
                mstrCSV_Write_File_Name = dlg.FileName
            End Using
            If mstrCSV_Write_File_Name.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) = False Then
                mstrCSV_Write_File_Name = mstrCSV_Write_File_Name & mstrCSV_Write_Filter_Chk
            End If
            mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
            Using fs As New FileStream(mstrCSV_Write_File_Name, FileMode.OpenOrCreate, FileAccess.Write, FileShare.None)
            End Using
            mintCSV_Write_Status = 0
        Catch ex As IOException
            mintCSV_Write_Status = 2
        Catch ex As Exception
            mintCSV_Write_Status = 9
        End Try
    End Sub

    ''' <summary>
    ''' Writes strText into mstrCSV_Write_File_Name as Shift_JIS: blnAppend False creates the file
    ''' holding the text as given, True adds the text as one line. False when it cannot write.
    ''' </summary>
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
        Try
            Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                If blnAppend = True Then
                    sw.Write(strText & vbNewLine)
                Else
                    sw.Write(strText)
                End If
            End Using
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

End Class
