Imports ReflectionUtilities

''' <summary>
''' Helpers of 003 that stand apart from the FTP core: value conversion by reflection.
''' </summary>
Public Class LibraryHelpersTests

    <Fact>
    Public Sub ChangeTypeInvariant_ConvertsToPlainAndNullableTypes()
        Assert.Equal(42, ReflectionHelper.ChangeTypeInvariant("42", GetType(Integer)))
        Assert.Equal(1.5, ReflectionHelper.ChangeTypeInvariant("1.5", GetType(Double?)))
    End Sub

End Class
