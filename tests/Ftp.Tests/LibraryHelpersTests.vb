Imports PasswordCrypto
Imports ReflectionUtilities

''' <summary>
''' Helpers of 003 that stand apart from the FTP core: value conversion by reflection and key
''' derivation from a password.
''' </summary>
Public Class LibraryHelpersTests

    <Fact>
    Public Sub ChangeTypeInvariant_ConvertsToPlainAndNullableTypes()
        Assert.Equal(42, ReflectionHelper.ChangeTypeInvariant("42", GetType(Integer)))
        Assert.Equal(1.5, ReflectionHelper.ChangeTypeInvariant("1.5", GetType(Double?)))
    End Sub

    <Fact>
    Public Sub DeriveKey_IsPbkdf2WithHmacSha256And600000Iterations()
        Assert.Equal("FlxNcYVXidccjLi0RJWOWgkG/LU26iZ3+dCnCBBq6dI=", KeyDeriver.DeriveKey("password", "saltsalt"))
    End Sub

End Class
