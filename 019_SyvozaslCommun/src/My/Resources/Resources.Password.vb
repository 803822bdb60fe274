Namespace My.Resources
    ''' <summary>
    ''' The two resources of frmPassword (moved here from Admin so that Admin, Detail and Etiq share
    ''' one copy), kept in frmPassword.resx: the restore caption and the splash image.
    ''' </summary>
    Partial Friend Module Resources
        Private passwordResources As New System.ComponentModel.ComponentResourceManager(GetType(frmPassword))

        Friend ReadOnly Property TxtRestaurationEnCours() As String
            Get
                Return passwordResources.GetString("TxtRestaurationEnCours", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Splash() As System.Drawing.Bitmap
            Get
                Return CType(passwordResources.GetObject("Splash", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
