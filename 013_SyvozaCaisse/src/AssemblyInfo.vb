Option Strict On
#Region "Imports"
Imports Syvoza.slBase
Imports Syvoza.slReport
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports System.Drawing.Printing
Imports Syvoza.slEtiq
Imports Syvoza.slBons
Imports Syvoza.slWorkflow
Imports Syvoza.slCommun
Imports Syvoza.slStVt
Imports System.Data.SqlClient
Imports System.Media
Imports Syvoza.slAzureInterface
#End Region

#Region "Classe AssemblyInfo"
''' <summary>
''' Reads the metadata of the assembly that defines frmCaisse2, whichever assembly creates this
''' object.
''' </summary>
Public Class AssemblyInfo

    Private myType As Type
    Sub New()
      myType = GetType(frmCaisse2)
    End Sub

    Public ReadOnly Property AsmName() As String
        Get
          Return myType.Assembly.GetName.Name
        End Get
    End Property
    Public ReadOnly Property AsmFQName() As String
        Get
          Return myType.Assembly.GetName.FullName
        End Get
    End Property
    Public ReadOnly Property CodeBase() As String
        Get
          Return myType.Assembly.CodeBase
        End Get
    End Property
    Public ReadOnly Property Copyright() As String
        Get
            Dim EA As Type = GetType(System.Reflection.AssemblyCopyrightAttribute)
            Dim attributes As Object() = myType.Assembly.GetCustomAttributes(EA, False)
            ' attributes(0) throws IndexOutOfRangeException when the assembly declares no such
            ' attribute. Company, Description, Product and Title follow the same rule, so each
            ' needs its attribute declared.
            Dim CRight As System.Reflection.AssemblyCopyrightAttribute = CType(attributes(0), System.Reflection.AssemblyCopyrightAttribute)

            Return CRight.Copyright
        End Get
    End Property
    Public ReadOnly Property Company() As String
        Get
            Dim EA As Type = GetType(System.Reflection.AssemblyCompanyAttribute)
            Dim attributes As Object() = myType.Assembly.GetCustomAttributes(EA, False)
            Dim CPY As System.Reflection.AssemblyCompanyAttribute = CType(attributes(0), System.Reflection.AssemblyCompanyAttribute)

            Return CPY.Company
        End Get
    End Property
    Public ReadOnly Property Description() As String
        Get
            Dim EA As Type = GetType(System.Reflection.AssemblyDescriptionAttribute)
            Dim attributes As Object() = myType.Assembly.GetCustomAttributes(EA, False)
            Dim DSC As System.Reflection.AssemblyDescriptionAttribute = CType(attributes(0), System.Reflection.AssemblyDescriptionAttribute)

            Return DSC.Description
        End Get
    End Property
    Public ReadOnly Property Product() As String
        Get
            Dim EA As Type = GetType(System.Reflection.AssemblyProductAttribute)
            Dim attributes As Object() = myType.Assembly.GetCustomAttributes(EA, False)
            Dim PDC As System.Reflection.AssemblyProductAttribute = CType(attributes(0), System.Reflection.AssemblyProductAttribute)

            Return PDC.Product
        End Get
    End Property
    Public ReadOnly Property Title() As String
        Get
            Dim EA As Type = GetType(System.Reflection.AssemblyTitleAttribute)
            Dim attributes As Object() = myType.Assembly.GetCustomAttributes(EA, False)
            Dim TTL As System.Reflection.AssemblyTitleAttribute = CType(attributes(0), System.Reflection.AssemblyTitleAttribute)

            Return TTL.Title
        End Get
    End Property
    Public ReadOnly Property Version() As String
        Get
            ' Gives all four parts, for example 2.5.1.0.
            Return myType.Assembly.GetName.Version.ToString
        End Get
    End Property
    Public ReadOnly Property ShortVersion() As String
        Get
            Return myType.Assembly.GetName.Version.Major & "." & myType.Assembly.GetName.Version.Minor & "." & myType.Assembly.GetName.Version.Build
        End Get
    End Property
End Class
#End Region
