''' <summary>
''' Holds discount limits parsed from a pipe-separated options string and decides whether a discount
''' rate may be granted. When the rate exceeds the level already unlocked, it asks for one of two
''' passwords. Format writes the same six fields back, so a parsed object round-trips.
''' currentMaxRemise keeps the highest level unlocked during the object's life.
''' </summary>
Public Class cMaxRemise
    Private currentMaxRemise As Double = 0
    Enum allowRemise
        Yes
        No
        Ask
    End Enum

    Public Shared Function CaisseAllowMagChange() As Boolean
        Dim maxRemise As New cMaxRemise(gGlobalOptions.OptMaxRemise)
        Return maxRemise.AllowMagChange
    End Function

    ''' <summary>
    ''' Rates up to the unlocked level pass at once. Above MaxRemise2 only Password2 is accepted,
    ''' below it either password is. An empty required password gives No, and a missing or wrong one
    ''' gives Ask. Example with limits 0.2 and 0.3: 0.25 without pass gives Ask, Password2 (case
    ''' ignored) unlocks 0.3, and a later 0.28 gives Yes directly.
    ''' </summary>
    Public Function IsAllowed(ByVal pRemise As Double, Optional ByVal pass As String = Nothing) As allowRemise
        If pRemise <= currentMaxRemise Then Return allowRemise.Yes
        If pRemise > MaxRemise2 Then
            If Password2.Length = 0 Then Return allowRemise.No
            If pass Is Nothing Then Return allowRemise.Ask
            If pass.ToLower = Password2.ToLower Then
                currentMaxRemise = MaxRemise2
                Return allowRemise.Yes
            Else
                Return allowRemise.Ask
            End If
        Else
            If Password.Length = 0 Then Return allowRemise.No
            If pass Is Nothing Then Return allowRemise.Ask
            If Password2.Length > 0 AndAlso pass.ToLower = Password2.ToLower Then
                currentMaxRemise = MaxRemise2
                Return allowRemise.Yes
            ElseIf pass.ToLower = Password.ToLower Then
                currentMaxRemise = MaxRemise
                Return allowRemise.Yes
            Else
                Return allowRemise.Ask
            End If
        End If
    End Function

    Public Property UseMaxRemise As Boolean
    Public Property MaxRemise As Double = 0.2
    Public Property Password As String = ""
    Public Property MaxRemise2 As Double = 0.2
    Public Property Password2 As String = ""
    Public Property AllowMagChange As Boolean = False

    ''' <summary>
    ''' Should be called with a string created by Format
    ''' </summary>
    Public Sub New(strMaxRemise As String)
        ' Six fields split by "|": use, limit, password, shop change, limit 2, password 2.
        ' Dots become commas for French parsing, so "0.2" and "0,2" both read 0.2. This
        ' applies to the limits only, not to the passwords.
        Dim parts() As String = strMaxRemise.Split("|"c)
        Me.UseMaxRemise = CType(parts(0), Boolean)
        Me.MaxRemise = Double.Parse(parts(1).Replace(".", ","), FrenchCulture)
        Me.Password = parts(2)
        Me.AllowMagChange = CType(parts(3), Boolean)
        Me.MaxRemise2 = Double.Parse(parts(4).Replace(".", ","), FrenchCulture)
        Me.Password2 = parts(5)
        ' Starts at the lower limit, so rates up to it need no password.
        currentMaxRemise = Math.Min(MaxRemise, MaxRemise2)
    End Sub

    Public ReadOnly Property Format() As String
        Get
            Return String.Format(FrenchCulture, "{0}|{1}|{2}|{3}|{4}|{5}", Me.UseMaxRemise, Me.MaxRemise, Me.Password, Me.AllowMagChange, Me.MaxRemise2, Me.Password2)
        End Get
    End Property
End Class
