Option Strict Off
Option Explicit On

Imports Npgsql

''' <summary>
''' What every master table helper holds: the shared connection and gobjCommDB.
''' </summary>
Public Class clsMaster
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB
End Class

Public Class clsTenpo : Inherits clsMaster : End Class
Public Class clsDbnri : Inherits clsMaster : End Class
Public Class clsBunri : Inherits clsMaster : End Class
Public Class clsTanto : Inherits clsMaster : End Class
Public Class clsSiire : Inherits clsMaster : End Class
Public Class clsMaker : Inherits clsMaster : End Class
Public Class clsSyohn : Inherits clsMaster : End Class
Public Class clsKmf : Inherits clsMaster : End Class
Public Class clsClass : Inherits clsMaster : End Class
Public Class clsRegmf : Inherits clsMaster : End Class

''' <summary>
''' The system table SYSTM: 期首 (HAJIME, first month of the fiscal year) and 締日 (SIME, closing
''' day, 0 = month end) of a company.
''' </summary>
Public Class clsSystm
    Inherits clsMaster

    Public Structure SYSTMData
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
    End Structure

    Public mudtSYSTM(0) As SYSTMData

    Public Sub subシステム_Clear_All()
        ReDim mudtSYSTM(0)
    End Sub

    ''' <summary>
    ''' Reads the SYSTM row of mudtSYSTM(0).mintKAISYA; False when there is none.
    ''' </summary>
    Public Function fncシステム_get() As Boolean
        Using cmd As New NpgsqlCommand("SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = @KAISYA", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mudtSYSTM(0).mintKAISYA)
            Using dr As NpgsqlDataReader = cmd.ExecuteReader()
                If dr.Read() = False Then
                    Return False
                End If
                mudtSYSTM(0).mintHAJIME = CInt(dr("HAJIME"))
                mudtSYSTM(0).mintSIME = CInt(dr("SIME"))
            End Using
        End Using
        Return True
    End Function
End Class

''' <summary>
''' The department master BUMON.
''' </summary>
Public Class clsBumon
    Inherits clsMaster

    Public mintKaisya As Integer

    ''' <summary>
    ''' Adds to dtb (keyed by TENPO and BUMON) a zero row for each department of mintKaisya in
    ''' range, with its DBNRI and BUNRI: for each store in range when blnTenpo is True, and under
    ''' store 99999 when blnAllTenpo is True. Keys already in dtb are left as they are.
    ''' </summary>
    Public Function FncBUMON_DataTable_Get_A(ByVal dtb As DataTable, ByVal blnTenpo As Boolean, ByVal blnAllTenpo As Boolean, ByVal lngTenpoFrom As Long, ByVal lngTenpoTo As Long, ByVal lngBumonFrom As Long, ByVal lngBumonTo As Long) As Boolean
        Dim dtbBumon As New DataTable
        Dim lstTenpo As New List(Of Integer)
        Dim rowIns As DataRow

        Using cmd As New NpgsqlCommand("SELECT BUMON, DBNRI, BUNRI FROM BUMON WHERE KAISYA = @KAISYA AND BUMON BETWEEN @FROM AND @TO ORDER BY BUMON", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mintKaisya)
            cmd.Parameters.AddWithValue("FROM", lngBumonFrom)
            cmd.Parameters.AddWithValue("TO", lngBumonTo)
            Using da As New NpgsqlDataAdapter(cmd)
                da.Fill(dtbBumon)
            End Using
        End Using

        If blnTenpo = True Then
            Using cmd As New NpgsqlCommand("SELECT TENPO FROM TENPO WHERE KAISYA = @KAISYA AND TENPO BETWEEN @FROM AND @TO ORDER BY TENPO", mcnnMate)
                cmd.Parameters.AddWithValue("KAISYA", mintKaisya)
                cmd.Parameters.AddWithValue("FROM", lngTenpoFrom)
                cmd.Parameters.AddWithValue("TO", lngTenpoTo)
                Using dr As NpgsqlDataReader = cmd.ExecuteReader()
                    While dr.Read()
                        lstTenpo.Add(CInt(dr("TENPO")))
                    End While
                End Using
            End Using
        End If
        If blnAllTenpo = True Then
            lstTenpo.Add(99999)
        End If

        For Each intTenpo As Integer In lstTenpo
            For Each rowBumon As DataRow In dtbBumon.Rows
                If dtb.Rows.Find(New Object() {intTenpo, rowBumon("BUMON")}) Is Nothing Then
                    rowIns = dtb.NewRow
                    rowIns("TENPO") = intTenpo
                    rowIns("BUMON") = rowBumon("BUMON")
                    rowIns("DBNRI") = rowBumon("DBNRI")
                    rowIns("BUNRI") = rowBumon("BUNRI")
                    dtb.Rows.Add(rowIns)
                End If
            Next
        Next
        Return True
    End Function
End Class
