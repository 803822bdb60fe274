Imports System.Reflection

''' <summary>
''' What the program knows of its own assembly at run time (its version is the one stations are
''' asked to run, frmVersion/frmDBUpdate).
''' </summary>
Public Class AssemblyInfo
    Dim myType As Type
    Public Sub New()
        myType = GetType(frmAdmin2)
    End Sub
    Public ReadOnly Property Version() As String
        Get
            Return myType.Assembly.GetName().Version.ToString()
        End Get
    End Property
    Public ReadOnly Property ShortVersion() As String
        Get
            Return myType.Assembly.GetName().Version.Major & "." &
                   myType.Assembly.GetName().Version.Minor & "." &
                   myType.Assembly.GetName().Version.Build
        End Get
    End Property
End Class
