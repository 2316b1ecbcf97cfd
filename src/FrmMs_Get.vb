Option Strict Off
Option Explicit On

Imports Npgsql

''' <summary>
''' The message form shared by the programs. Nothing in MT2302 shows it; Load hands it the
''' connection.
''' </summary>
Public Class FrmMs_Get
    Inherits System.Windows.Forms.Form

    Public mcnnMate As NpgsqlConnection
End Class
