' Holds shared definitions for a stock-threshold view: two lists of display-mode labels, a
' date-filter enum, a grid row type and print options. The row type extends gridElem with an
' article and store id, three alarm values and an ordered quantity.
Imports Syvoza.slTools
Imports Syvoza.slStVt
Imports Syvoza.slCommun
Imports System.Data.Linq.SqlClient
Imports System.Data.SqlClient
Imports System.Reflection

Public Module defs
    ''' <summary>
    ''' The two arrays differ only in the label paired with value 1, so a caller picks the second
    ''' when ordered quantities count in the stock figure.
    ''' </summary>
    Public displayModesSeuil As ListItem() = {New ListItem("Ecart", &H9), New ListItem("Seuil", &H8), New ListItem("Stock", 1)}
    Public displayModesSeuilCom As ListItem() = {New ListItem("Ecart", &H9), New ListItem("Seuil", &H8), New ListItem("Stock+Com.", 1)}

    Public Enum DateComFilterType
        com
        livr
        regl
    End Enum

    Public Class gridElemSeuil
        Inherits gridElem
        Public idArt As Long
        Public idMag As Integer
        Public alarm1 As Integer
        Public alarm2 As Integer
        Public alarm3 As Integer
        Public qttCom As Integer
        Sub New(idArt As Long, idMag As Integer, qtt As Integer, alarm1 As Integer, alarm2 As Integer, alarm3 As Integer, qttCom As Integer)
            ' qtt is inherited from gridElem and is stored as a Decimal, so the integer argument
            ' is widened here.
            Me.qtt = (New Decimal(qtt))
            Me.idArt = idArt
            Me.idMag = idMag
            Me.alarm1 = alarm1
            Me.alarm2 = alarm2
            Me.alarm3 = alarm3
            Me.qttCom = qttCom
        End Sub
    End Class

    Public Class PrintSeuilOpt
        Inherits cPrinterOpt
        Public expandMag As Boolean
        Public expandModel As Boolean
        Public level As Integer

        ''' <summary>
        ''' The empty constructor leaves expandMag and expandModel False and level 0 until the
        ''' caller sets them.
        ''' </summary>
        Public Sub New()

        End Sub
    End Class
End Module
