''' <summary>
''' Common base for label design elements, storing id, type and bounds and moving them between three
''' forms: a live Windows control, an EtiqCtrl record and a caret-separated string.
''' LoadWindowsControl applies the stored bounds to a control and keeps it. PreserveWindowsControl
''' copies the control's bounds back, so it needs a load first. Subclasses add their own settings
''' through GetOptions and SetOptions.
''' </summary>
Public MustInherit Class cEtiqControl

    Public etiqCtrlType As ctrlTypeEnum
    Private left As Integer
    Private top As Integer
    Private width As Integer
    Private height As Integer
    Protected id As Integer

    Public WriteOnly Property CtrlId() As Integer
        Set(ByVal value As Integer)
            id = value
        End Set
    End Property

    Public ReadOnly Property CtrlName() As String
        Get
            ' Builds the control name from the id; a negative id such as -3 gives "ctrl_3".
            Return ("ctrl" & id).Replace("-", "_")
        End Get
    End Property

    Protected WithEvents m_windowsCtrl As Control

    Public ReadOnly Property WindowsControl() As Control
        Get
            Return Me.m_windowsCtrl
        End Get
    End Property

    Public Overridable Sub LoadWindowsControl(ByVal value As Control)
        Me.m_windowsCtrl = value
        Me.m_windowsCtrl.Left = Me.left
        Me.m_windowsCtrl.Top = Me.top
        Me.m_windowsCtrl.Width = Me.width
        Me.m_windowsCtrl.Height = Me.height
        Me.m_windowsCtrl.Name = Me.CtrlName
    End Sub

    Public Overridable Sub PreserveWindowsControl()
        Me.left = Me.m_windowsCtrl.Left
        Me.top = Me.m_windowsCtrl.Top
        Me.width = Me.m_windowsCtrl.Width
        Me.height = Me.m_windowsCtrl.Height
    End Sub

    Public MustOverride Function GetOptions() As String
    Public MustOverride Sub SetOptions(ByVal dataStr As String)


    Public Sub LoadBaseData(ByVal item As EtiqCtrl)
        Me.id = item.id
        Me.left = item._left
        Me.top = item._top
        Me.width = item._width
        Me.height = item._height
        Me.etiqCtrlType = CType(item.type, ctrlTypeEnum)
    End Sub

    ''' <summary>
    ''' Writes the bounds and the type but leaves the record's id untouched.
    ''' </summary>
    Public Sub SaveBaseData(ByVal item As EtiqCtrl)
        item._left = Me.left
        item._top = Me.top
        item._width = Me.width
        item._height = Me.height
        item.type = CType(Me.etiqCtrlType, Byte)
    End Sub

    Public Function ExportBaseData() As String
        ' The type comes first, and ImportBaseData reads the fields in this same order. The id is
        ' not part of the string.
        Return String.Format("{0}^{1}^{2}^{3}^{4}", CInt(Me.etiqCtrlType), Me.left, Me.top, Me.width, Me.height)
    End Function

    Public Sub ImportBaseData(ByVal dataStr As String)
        Dim tabData() As String = dataStr.Split("^"c)
        Me.etiqCtrlType = CType(CInt(tabData(0)), ctrlTypeEnum)
        Me.left = CInt(tabData(1))
        Me.top = CInt(tabData(2))
        Me.width = CInt(tabData(3))
        Me.height = CInt(tabData(4))
    End Sub

End Class
