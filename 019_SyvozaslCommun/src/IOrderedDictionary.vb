Imports System.Collections.Specialized

''' <summary>
''' Collection de clé valeurs indexées par une clé ( TValue = CValueKey )
''' </summary><remarks>
'''   >> CODE SOURCE NON UTILISÉ, NI TESTÉ <<
''' </remarks>
Friend Interface IOrderedDictionary
    ''Collection Methods ----------------------------------------------------------------------------------------------------

    Sub Insert(ByVal index As Integer, ByVal key As Object, ByVal value As Object)
    ''' <summary>
    ''' Takes a position, not a key, so it matches the same index that Insert uses to place entries.
    ''' </summary>
    Sub RemoveAt(ByVal index As Integer)

End Interface
