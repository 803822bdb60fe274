Imports Syvoza.slBase

Public Class AccessRightsTests

    <Fact>
    Public Sub LevelAndRightsFollowThePasswordEntered()
        Dim rights As New cAccessRightsMgr
        rights.ChangePassword(AccessLevel.L2, "Vendeur2")
        rights.SetAccess(AccessLevel.L2, UserAccess.GestionCaisse, True)

        ' No level yet: no right at all.
        Assert.False(rights.HasAccess(UserAccess.GestionCaisse))
        Assert.False(rights.ChangeLevel("mauvais"))
        Assert.Equal(AccessLevel.None, rights.GetLevel)

        ' Passwords are compared without case.
        Assert.True(rights.ChangeLevel("vendeur2"))
        Assert.Equal(AccessLevel.L2, rights.GetLevel)
        Assert.True(rights.HasAccess(UserAccess.GestionCaisse))
        Assert.False(rights.HasAccess(UserAccess.Administration))
        ' L0 is the highest level: L2 satisfies L3 and L4, not L1.
        Assert.True(rights.HasLevel(AccessLevel.L3))
        Assert.True(rights.HasLevel(AccessLevel.None))
        Assert.False(rights.HasLevel(AccessLevel.L1))

        ' Going down a level asks for no password.
        Assert.True(rights.ChangeLevel(AccessLevel.L4))
        Assert.Equal(AccessLevel.L4, rights.GetLevel)

        ' Removing one right of a level keeps the others.
        rights.SetAccess(AccessLevel.L1, UserAccess.Administration, False)
        Assert.False(rights.HasAccess(AccessLevel.L1, UserAccess.Administration))
        Assert.True(rights.HasAccess(AccessLevel.L1, UserAccess.GestionCaisse))
    End Sub

End Class
