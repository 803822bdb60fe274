Imports System.Reflection

''' <summary>
''' The back office's version and assembly attributes, shown in the main window's title and in
''' frmAbout.
''' </summary>
Public Class AssemblyInfo
    Private myType As Type = GetType(frmDetail)

    Private Function Attr(Of T As Attribute)() As T
        Return CType(myType.Assembly.GetCustomAttributes(GetType(T), False)(0), T)
    End Function

    Public ReadOnly Property Copyright() As String
        Get
            Return Attr(Of AssemblyCopyrightAttribute)().Copyright
        End Get
    End Property
    Public ReadOnly Property Description() As String
        Get
            Return Attr(Of AssemblyDescriptionAttribute)().Description
        End Get
    End Property
    Public ReadOnly Property Title() As String
        Get
            Return Attr(Of AssemblyTitleAttribute)().Title
        End Get
    End Property
    Public ReadOnly Property Version() As String
        Get
            Return myType.Assembly.GetName().Version.ToString()
        End Get
    End Property
    Public ReadOnly Property ShortVersion() As String
        Get
            Dim v = myType.Assembly.GetName().Version
            Return v.Major & "." & v.Minor & "." & v.Build
        End Get
    End Property
End Class
