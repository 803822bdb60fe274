Imports System.Reflection
Imports System.Runtime.InteropServices

Public Class AssemblyInfo
  'La classe AssemblyInfo. permet de connaître au runtime les caratéristiques de l'assembly'
  Dim myType As Type
  Public Sub New()
    myType = GetType(frmDalroNex)
  End Sub
  Public ReadOnly Property AsmName() As String
    Get
     Return myType.Assembly.GetName().Name
    End Get
  End Property
  Public ReadOnly Property AsmFQName() As String
    Get
      Return myType.Assembly.GetName().FullName
    End Get
  End Property
  Public ReadOnly Property CodeBase() As String
    Get
     Return myType.Assembly.CodeBase
    End Get
  End Property
  Public ReadOnly Property Copyright() As String
    Get
     Return CType(myType.Assembly. _
     GetCustomAttributes(GetType(AssemblyCopyrightAttribute), _
     False)(0), AssemblyCopyrightAttribute).Copyright
    End Get
  End Property
  Public ReadOnly Property Company() As String
    Get
      Return CType(myType.Assembly. _
      GetCustomAttributes(GetType(AssemblyCompanyAttribute), _
      False)(0), AssemblyCompanyAttribute).Company
    End Get
  End Property
  Public ReadOnly Property Description() As String
    Get
      Return CType(myType.Assembly. _
      GetCustomAttributes(GetType(AssemblyDescriptionAttribute), _
      False)(0), AssemblyDescriptionAttribute).Description
    End Get
  End Property
  Public ReadOnly Property Product() As String
    Get
      Return CType(myType.Assembly. _
      GetCustomAttributes(GetType(AssemblyProductAttribute), _
      False)(0), AssemblyProductAttribute).Product
    End Get
  End Property
  Public ReadOnly Property Title() As String
    Get
      Return CType(myType.Assembly. _
      GetCustomAttributes(GetType(AssemblyTitleAttribute), _
      False)(0), AssemblyTitleAttribute).Title
    End Get
  End Property
  Public ReadOnly Property Version() As String
    Get
      Return myType.Assembly.GetName().Version.ToString()
    End Get
  End Property
  Public ReadOnly Property ShortVersion() As String
    Get
      Return myType.Assembly.GetName().Version.Major & "." & _
             myType.Assembly.GetName().Version.Minor & "." & _
             myType.Assembly.GetName().Version.Build
    End Get
  End Property
End Class
