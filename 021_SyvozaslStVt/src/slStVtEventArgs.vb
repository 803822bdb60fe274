' Event-argument classes that carry data to event handlers: a grid selection, a selected grid
' element, the grid printer used for a header, a missing stock quantity and a cancelled reference
' number. Each class is a plain holder whose constructor fills its properties, so a handler reads
' exactly what the raiser passed in. SelectionInfoEventArgs is the only one with two shapes, and
' its MultipleSel flag tells the handler which shape it received.
Imports Syvoza.slCommun
Imports C1.Data


''' <summary>
''' Describes a selection in one of two shapes: a single data row, or a multiple selection described
''' only by colour, size and length strings.
''' </summary>
Public Class SelectionInfoEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Set by the constructors: False means Row is filled, True means Couleur, Taille and Longueur
    ''' are filled instead.
    ''' </summary>
    Private _multipleSel As Boolean
    Private _row As C1DataRow
    Private _couleur As String
    Private _taille As String
    Private _longueur As String

    Public Property MultipleSel() As Boolean
        Get
            Return _multipleSel
        End Get
        Set(ByVal Value As Boolean)
            _multipleSel = Value
        End Set
    End Property

    Public Property Row() As C1DataRow
        Get
            Return _row
        End Get
        Set(ByVal Value As C1DataRow)
            _row = Value
        End Set
    End Property

    Public Property Couleur() As String
        Get
            Return _couleur
        End Get
        Set(ByVal Value As String)
            _couleur = Value
        End Set
    End Property
    Public Property Taille() As String
        Get
            Return _taille
        End Get
        Set(ByVal Value As String)
            _taille = Value
        End Set
    End Property
    Public Property Longueur() As String
        Get
            Return _longueur
        End Get
        Set(ByVal Value As String)
            _longueur = Value
        End Set
    End Property

    ''' <summary>
    ''' Single-row form, in which Couleur, Taille and Longueur stay Nothing.
    ''' </summary>
    Public Sub New(ByVal r As C1DataRow)
        Row = r
        MultipleSel = False
    End Sub

    ''' <summary>
    ''' Multiple-selection form, in which Row stays Nothing; the three values are kept as given and
    ''' are not checked.
    ''' </summary>
    Public Sub New(ByVal coul As String, ByVal tail As String, ByVal longu As String)
        Couleur = coul
        Taille = tail
        Longueur = longu
        MultipleSel = True
    End Sub
End Class

Public Class SelectionDataEventArgs
    Inherits EventArgs

    Private _elem As gridElem

    Public Property Elem() As gridElem
        Get
            Return _elem
        End Get
        Set(ByVal Value As gridElem)
            _elem = Value
        End Set
    End Property

    Public Sub New(ByVal element As gridElem)
        Elem = element
    End Sub

End Class
Public Class PrintCTLHeaderEventArgs
    Inherits EventArgs

    Private _gridPrinter As CGridPrinter

    Public Property GridPrinter() As CGridPrinter
        Get
            Return _gridPrinter
        End Get
        Set(ByVal Value As CGridPrinter)
            _gridPrinter = Value
        End Set
    End Property

    Public Sub New(ByVal aGridPrinter As CGridPrinter)
        GridPrinter = aGridPrinter
    End Sub

End Class

''' <summary>
''' Reports how much quantity is lacking, as a Decimal so that fractional quantities are kept.
''' </summary>
Public Class NotEnoughStockEventArgs
    Inherits EventArgs

    Private _missing As Decimal

    Public Property Missing() As Decimal
        Get
            Return _missing
        End Get
        Set(ByVal Value As Decimal)
            _missing = Value
        End Set
    End Property

    Public Sub New(ByVal missingQte As Decimal)
        Missing = missingQte
    End Sub

End Class

''' <summary>
''' Carries a cancelled reference as an integer.
''' </summary>
Public Class CanceledRefEventArgs
    Inherits EventArgs

    Private _canceled As Integer

    Public Property Canceled() As Integer
        Get
            Return _canceled
        End Get
        Set(ByVal Value As Integer)
            _canceled = Value
        End Set
    End Property

    Public Sub New(ByVal canceledRef As Integer)
        Canceled = canceledRef
    End Sub
End Class
