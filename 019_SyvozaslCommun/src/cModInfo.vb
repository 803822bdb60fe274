Imports Syvoza.slConnect
Imports Syvoza.slTools

''' <summary>
''' Loads one model's details through the GetModInfo procedure. The output values are read back
''' from its parameters.
''' </summary>
Public Class cModInfo
    Implements IDisposable
    Private disposed As Boolean

    ' Implement IDisposable.
    ' Do not make this method Overridable.
    ' A derived class should not be able to override this method.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' This object will be cleaned up by the Dispose method.
        ' Therefore, you should call GC.SupressFinalize to
        ' take this object off the finalization queue
        ' and prevent finalization code for this object
        ' from executing a second time.
        GC.SuppressFinalize(Me)
    End Sub

    ' Dispose(ByVal disposing As Boolean) executes in two distinct scenarios.
    ' If disposing equals True, the method has been called directly
    ' or indirectly by a user's code. Managed and unmanaged resources
    ' can be disposed.
    ' If disposing equals False, the method has been called by the
    ' runtime from inside the finalizer and you should not reference
    ' other objects. Only unmanaged resources can be disposed.
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Check to see if Dispose has already been called.
        If Not Me.disposed Then
            ' If disposing equals True, dispose all managed
            ' and unmanaged resources.
            If disposing Then
                ' Dispose managed resources.
                prMod.Dispose()
                ' Every property uses prMod, so none of them works after Dispose.
                prMod = Nothing
            End If
        End If
        ' Note disposing has been done.
        Me.disposed = True
    End Sub

    ''' <summary>
    ''' One procedure object per instance. Its parameters are declared once in the constructor
    ''' and reused by every Model change.
    ''' </summary>
    Private prMod As New cProcExec("GetModInfo")
    Public Sub New()
        prMod.AddParam("idMod", 0)
        prMod.AddParam("model", "", 50, ParameterDirection.Output)
        prMod.AddParam("fourn", "", 32, ParameterDirection.Output)
        prMod.AddParam("cat", "", 50, ParameterDirection.Output)
        prMod.AddParam("scat", "", 50, ParameterDirection.Output)
        prMod.AddParam("obs", "", 255, ParameterDirection.Output)
        prMod.AddParam("imageFile", "", 256, ParameterDirection.Output)
    End Sub

    ''' <summary>
    ''' Returns 0 until set. Each set runs the procedure, even with the same id, and refreshes
    ''' every output property.
    ''' </summary>
    Public Property Model() As Integer
        Get
            Return prMod.IntParamValue("idMod")
        End Get
        Set(value As Integer)
            prMod.ChangeParamValue("idMod", value)
            prMod.Exec()
        End Set
    End Property

    Public ReadOnly Property ModelName() As String
        Get
            Return prMod.StrParamValue("model")
        End Get
    End Property

    Public ReadOnly Property ModelImageFileName() As String
        Get
            ' With no stored image name, the picture is searched by model name. With a stored
            ' name whose file is missing, the result is "" and no search is made.
            If prMod.StrParamValue("imageFile") Is Nothing OrElse prMod.StrParamValue("imageFile").Length = 0 Then
                Return MatchingFileName(ModelName)
            ElseIf IO.File.Exists(ImageDirectory & "\" & prMod.StrParamValue("imageFile")) Then
                Return ImageDirectory & "\" & prMod.StrParamValue("imageFile")
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Tries jpg, png, bmp and gif in that order; the first existing file wins. Returns Nothing
    ''' when none exists, unlike the "" above.
    ''' </summary>
    Public Shared Function MatchingFileName(modelName As String) As String
        If IO.File.Exists(ImageDirectory & "\" & modelName & ".jpg") Then
            Return ImageDirectory & "\" & modelName & ".jpg"
        ElseIf IO.File.Exists(ImageDirectory & "\" & modelName & ".png") Then
            Return ImageDirectory & "\" & modelName & ".png"
        ElseIf IO.File.Exists(ImageDirectory & "\" & modelName & ".bmp") Then
            Return ImageDirectory & "\" & modelName & ".bmp"
        ElseIf IO.File.Exists(ImageDirectory & "\" & modelName & ".gif") Then
            Return ImageDirectory & "\" & modelName & ".gif"
        Else
            Return Nothing
        End If
    End Function

    Public ReadOnly Property ModelFourn() As String
        Get
            Return prMod.StrParamValue("fourn")
        End Get
    End Property

    Public ReadOnly Property ModelCat() As String
        Get
            Return prMod.StrParamValue("cat")
        End Get
    End Property

    Public ReadOnly Property ModelSCat() As String
        Get
            Return prMod.StrParamValue("scat")
        End Get
    End Property

    Public ReadOnly Property ModelCrit() As String
        Get
            ' Runs a separate procedure on every read.
            Return ExecReturnProc("GetModCrit", "idMod", Model, "crit", "", 256)
        End Get
    End Property

    Public ReadOnly Property ModelCoul() As String
        Get
            ' Distinct colour names sorted by name, joined with ", ". An empty result gives an
            ' empty list.
            Dim lst As List(Of String) = GetListOfStringFromDB("SELECT  DISTINCT couleur.nom " _
                      & "FROM Article INNER JOIN " _
                      & "couleur ON Article.idCoul = couleur.id INNER JOIN " _
                      & "Model ON Article.idMod = Model.id " _
                      & "WHERE   Model.id=" & CStr(Model) _
                      & " ORDER BY dbo.couleur.nom")
            Dim list As New cStringSeparator(", ")
            For Each st As String In lst
                list.AddElement(st)
            Next
            lst.Clear()
            Return list.Build
        End Get
    End Property

    Public ReadOnly Property ModelObs() As String
        Get
            Return prMod.StrParamValue("obs")
        End Get
    End Property

    Public ReadOnly Property ModelLongDesc() As String
        Get
            ' The resource format receives a line break as {0}, the category as {1} and the
            ' subcategory as {2}.
            Return String.Format(My.Resources.TxtCat10SCat2, vbCrLf, ModelCat, ModelSCat)
        End Get
    End Property

    Public ReadOnly Property ModelDesc() As String
        Get
            ' Parts are not trimmed, so an empty category leaves a double space.
            Return String.Format("{0} {1} {2}", ModelName, ModelCat, ModelSCat)
        End Get
    End Property

    Public ReadOnly Property ModelFullDesc() As String
        Get
            ' The supplier is included only when CanShowFourn allows it.
            If CanShowFourn() Then
                Return String.Format("{0} {1} {2} {3}", ModelFourn, ModelName, ModelCat, ModelSCat)
            Else
                Return ModelDesc
            End If
        End Get
    End Property

End Class
