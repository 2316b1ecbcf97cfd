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
    ''' Filled by the runs issue: adds a zero row for each department in range.
    ''' </summary>
    Public Function FncBUMON_DataTable_Get_A(ByVal dtb As DataTable, ByVal blnTenpo As Boolean, ByVal blnAllTenpo As Boolean, ByVal lngTenpoFrom As Long, ByVal lngTenpoTo As Long, ByVal lngBumonFrom As Long, ByVal lngBumonTo As Long) As Boolean
        Return True
    End Function
End Class
