Option Strict Off
Option Explicit On

''' <summary>
''' The function-key panel of the print-range screen: the message line, the progress bar and a
''' button for each key 1–24 (13–24 are Shift+F1 to Shift+F12).
''' </summary>
Public Class CntFP
    Inherits System.Windows.Forms.UserControl

    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPintPbar(1) As Integer
    Public mcntFPstrMsg As String = ""

    ''' <summary>
    ''' A click on an enabled key button, with its key number.
    ''' </summary>
    Public Event cntFP_Click(ByVal intKey As Integer)

    Private mbtnFP(24) As System.Windows.Forms.Button
    Private mlblMsg As New System.Windows.Forms.Label
    Private mpgbBar As New System.Windows.Forms.ProgressBar

    Public Sub New()
        MyBase.New()

        Dim intI As Integer
        Dim intK As Integer

        Me.Size = New Size(1010, 140)
        mlblMsg.Bounds = New Rectangle(8, 4, 700, 22)
        mlblMsg.BorderStyle = BorderStyle.Fixed3D
        mlblMsg.BackColor = Color.White
        mlblMsg.ForeColor = Color.Red
        mpgbBar.Bounds = New Rectangle(720, 4, 282, 22)
        Me.Controls.Add(mlblMsg)
        Me.Controls.Add(mpgbBar)
        ' Keys 1–12 on the upper row, 13–24 below, in blocks of four.
        For intI = 1 To 24
            intK = (intI - 1) Mod 12
            mbtnFP(intI) = New System.Windows.Forms.Button
            With mbtnFP(intI)
                .Bounds = New Rectangle(8 + intK * 80 + (intK \ 4) * 10, 32 + ((intI - 1) \ 12) * 54, 78, 50)
                .Tag = intI
                .TabStop = False
            End With
            AddHandler mbtnFP(intI).Click, AddressOf btnFP_Click
            Me.Controls.Add(mbtnFP(intI))
        Next
        Call mcntFP_Init()
    End Sub

    ''' <summary>
    ''' Every key off and unnamed, no message, an empty progress bar.
    ''' </summary>
    Public Sub mcntFP_Init()
        Dim intI As Integer

        For intI = 0 To 24
            mcntFPintF_FUNC(intI) = False
            mcntFPstrL_NAME(intI) = ""
            mcntFPstrB_NAME(intI) = ""
            mcntFPcolBColor(intI) = SystemColors.Control
            mcntFPcolFColor(intI) = Color.Black
        Next
        mcntFPintPbar(0) = 0
        mcntFPintPbar(1) = 0
        mcntFPstrMsg = ""
    End Sub

    ''' <summary>
    ''' 1 shows the keys, 5 the message mcntFPstrMsg, 6 the progress bar: mcntFPintPbar(0) is its
    ''' maximum and (1) its value.
    ''' </summary>
    Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        Dim intI As Integer

        Select Case intMode
            Case 1
                For intI = 1 To 24
                    With mbtnFP(intI)
                        .Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
                        .BackColor = mcntFPcolBColor(intI)
                        .ForeColor = mcntFPcolFColor(intI)
                        .Enabled = mcntFPintF_FUNC(intI)
                    End With
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
                mlblMsg.Refresh()
            Case 6
                mpgbBar.Maximum = mcntFPintPbar(0)
                mpgbBar.Value = Math.Min(mcntFPintPbar(1), mcntFPintPbar(0))
                mpgbBar.Refresh()
        End Select
    End Sub

    Private Sub btnFP_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent cntFP_Click(CInt(CType(sender, Control).Tag))
    End Sub
End Class
