' Holds the geometry and printer settings of one label page and copies them to and from a
' C1DataRow of the page table. LoadData fills every field from the row, and SaveData writes them
' back while leaving the row as the source of the page id.
Imports C1.Data

''' <summary>
''' Define the label page
''' </summary>
Public Class cEtiqPage
    Public pageName As String
    Private id As Integer
    Public etiqWidth As Double
    Public etiqHeight As Double
    Public topSpace As Double
    Public leftSpace As Double
    Public etiqSpaceWidth As Double
    Public etiqSpaceHeight As Double
    ''' <summary>
    ''' A page built in code starts with a one-by-one grid, but LoadData passes 0, not 1, as the
    ''' fallback for these two counts.
    ''' </summary>
    Public nbEtiqCol As Integer = 1
    Public nbEtiqRow As Integer = 1
    Public usePrinter As Boolean
    Public printerName As String
    Public printSeparatePages As Boolean
    Public isDefault As Boolean

    ''' <summary>
    ''' id is only set from a row, so a page created with New reports 0 until LoadData or SaveData
    ''' has run.
    ''' </summary>
    Public ReadOnly Property PageId() As Integer
        Get
            Return Me.id
        End Get
    End Property

    Public Sub LoadData(row As C1DataRow)
        Me.id = Utils.MyGetAttribute(row, "id", 0)
        Me.pageName = Utils.MyGetAttribute(row, "nom", "")
        isDefault = Utils.MyGetAttribute(row, "isDefault", False)
        Me.etiqWidth = Utils.MyGetAttribute(row, "width", 0.0)
        Me.etiqHeight = Utils.MyGetAttribute(row, "height", 0.0)
        Me.topSpace = Utils.MyGetAttribute(row, "topSpace", 0.0)
        Me.leftSpace = Utils.MyGetAttribute(row, "leftSpace", 0.0)
        Me.etiqSpaceWidth = Utils.MyGetAttribute(row, "spaceWidth", 0.0)
        Me.etiqSpaceHeight = Utils.MyGetAttribute(row, "spaceHeight", 0.0)
        Me.nbEtiqCol = Utils.MyGetAttribute(row, "nbCol", 0)
        Me.nbEtiqRow = Utils.MyGetAttribute(row, "nbRow", 0)
        Me.usePrinter = Utils.MyGetAttribute(row, "usePrinter", False)
        Me.printerName = Utils.MyGetAttribute(row, "printerName", "")
        Me.printSeparatePages = Utils.MyGetAttribute(row, "printSeparatePages", False)
    End Sub

    Public Sub SaveData(row As C1DataRow)
        ' The id is read from the row rather than written to it, so the row keeps the key; for a
        ' freshly added row this picks up the id the data view gave it.
        Me.id = Utils.MyGetAttribute(row, "id", 0)
        row.Item("nom") = Me.pageName
        row.Item("isDefault") = Me.isDefault
        row.Item("width") = Me.etiqWidth
        row.Item("height") = Me.etiqHeight
        row.Item("topSpace") = Me.topSpace
        row.Item("leftSpace") = Me.leftSpace
        row.Item("spaceWidth") = Me.etiqSpaceWidth
        row.Item("spaceHeight") = Me.etiqSpaceHeight
        row.Item("nbCol") = Me.nbEtiqCol
        row.Item("nbRow") = Me.nbEtiqRow
        row.Item("usePrinter") = Me.usePrinter
        row.Item("printerName") = Me.printerName
        row.Item("printSeparatePages") = Me.printSeparatePages
    End Sub

End Class
