''' <summary>
''' A dialog for editing a grid's style set, serialized as a string, against a sample outline grid.
''' ShowDialog stores the mode and calls LoadGrid. Mode 0 takes the display style and mode 1 the
''' print style from slStVt.Utils, while mode 2 uses whatever the caller put in flexStyle. LoadGrid
''' parses the string into flex.Styles, lists the style names in cbStyles and builds the sample
''' rows. Picking a name opens that style in pGrid for editing. OK serializes the styles back into
''' flexStyle and, in modes 0 and 1, into the matching Utils property. In mode 2 the caller reads
''' flexStyle afterwards.
''' </summary>
Public Class frmStyles
    Inherits Syvoza.slBase.frmBaseDlg

    ''' <summary>
    ''' mode info the display mode: 0>display, 1>Print
    ''' </summary>
    ''' <remarks></remarks>
    Dim mode As Integer = 2

    ''' <summary>
    ''' Backing string for flexStyle. In mode 2 the caller must fill it before ShowDialog, and after
    ''' OK it holds the edited style string.
    ''' </summary>
    Private m_Style As String = Nothing

    ''' <summary>
    ''' flexStyle is the property that holds the grid 'current' style.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property flexStyle() As String
        Get
            Return m_Style
        End Get
        Set(ByVal value As String)
            m_Style = value
        End Set
    End Property

    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' pass in the mode: 0=Display, 1=Print and catch the result
    ''' </summary>
    ''' <param name="mode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function ShowDialog(ByVal mode As Integer) As DialogResult
        ' The mode is stored before LoadGrid because LoadGrid and the button handlers all branch
        ' on it.
        Me.mode = mode
        LoadGrid()
        Return MyBase.ShowDialog()
    End Function

    Private Sub LoadGrid()

        ' clears styles
        flex.Styles.Clear()

        ' add styles
        Dim r, c, sc, q, p As Integer
        ' Any mode other than 0, 1 or 2 leaves flexStyle as it is and skips the mode 2 check.
        Select Case mode
            Case 0
                ' tested
                flexStyle = slStVt.Utils.DisplayStyle
            Case 1
                ' tested
                flexStyle = slStVt.Utils.PrintStyle
            Case 2
                ' tested
                If flexStyle = Nothing Then
                    ' In Visual Basic, comparing a string with = Nothing is also true for an empty
                    ' string, so an empty flexStyle is rejected too.
                    Throw New slTools.cTools.SyvozaException("avec mode = 2, il faut définir flexStyle avant ShowDialog")
                End If
        End Select

        ' parcours des styles
        flex.Styles.ParseString(flexStyle)

        ' copy flexStyle names
        cbStyles.Items.Clear()
        ' Combo indexes match Styles indexes one for one, which cbStyles_SelectedIndexChanged
        ' relies on.
        For sc = 0 To flex.Styles.Count - 1
            cbStyles.Items.Add(flex.Styles(sc).Name)
        Next

        ' Vider la grille
        flex.Rows.Count = 2
        flex.Tree.Column = 0
        flex.Cols.Count = 6
        flex.Cols(0).AllowEditing = False
        flex.Cols(0).Caption = "couleur/taille"
        If mode <> 2 Then
            flex.Cols(0).Style = flex.Styles("TitresV")
        End If
        For c = 2 To 5
            flex.Cols(c).Caption = "t" + CStr(c)
        Next
        flex.Cols(1).AllowEditing = False
        flex.Cols(1).Caption = My.Resources.ButtonTotal
        If mode <> 2 Then
            flex.Cols(1).Style = flex.Styles("TotalV")
        End If
        ' sc now serves as the running row index and is raised before each insert. Modes 0 and 1
        ' add 5 c nodes with 4 m children each, giving 25 rows (2 to 26). Mode 2 adds 5 x (1 + 4 x
        ' (1 + 5 x 6)) = 625 rows (2 to 626).
        sc = 1
        For r = 0 To 4
            sc += 1
            flex.Rows.InsertNode(sc, 0)
            flex(sc, 0) = "c" + CStr(sc)
            flex.Rows(sc).AllowDragging = False
            If mode = 2 Then
                ' mode = 2 Affichage de vt
                flex.Rows(sc).Style = flex.Styles("Subtotal0")
            Else
                flex.Rows(sc).Style = flex.Styles("SousTot")
            End If

            ' niveaux expansés ?
            For p = 0 To 3
                sc += 1
                flex.Rows.InsertNode(sc, 1)
                flex(sc, 0) = "m" + CStr(p)
                If mode = 2 Then
                    ' mode = 2 Affichage de vt
                    flex.Rows(sc).Style = flex.Styles("Subtotal1")
                    For q = 0 To 4
                        sc += 1
                        flex.Rows.InsertNode(sc, 2)
                        flex(sc, 0) = "x" + CStr(q)
                        ' mode = 2 Affichage de vt
                        If mode = 2 Then
                            flex.Rows(sc).Style = flex.Styles("Subtotal2")
                            ' Only in mode 2 does the outline reach level 3, so the Subtotal0 to
                            ' Subtotal2 styles all show.
                            For z As Integer = 0 To 4
                                sc += 1
                                flex.Rows.InsertNode(sc, 3)
                                flex(sc, 0) = "y" + CStr(z)
                            Next
                        End If
                    Next
                End If
            Next
        Next


        If mode <> 2 Then
            flex.Rows(0).Style = flex.Styles("TitresH")
        End If
        flex(1, 0) = My.Resources.ButtonTotal
        flex.Rows(1).AllowEditing = False
        If mode = 2 Then
            flex.Rows(1).Style = flex.Styles("GrandTotal")
        Else
            flex.Rows(1).Style = flex.Styles("TotalH")
        End If

        ' écrire un item
        flex(2, 3) = 5
        flex(3, 4) = 6
        flex(4, 1) = 7
        flex(1, 5) = 8

        flex.AutoSizeCols()

        flex.Tree.Show(0)
    End Sub

    Private Sub cbStyles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbStyles.SelectedIndexChanged
        ' pGrid edits the Style object itself, so changes show in the grid without reparsing.
        pGrid.SelectedObject = flex.Styles(cbStyles.SelectedIndex)
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ' Only OK writes results back, so closing any other way leaves the stored styles
        ' unchanged.
        flexStyle = flex.Styles.BuildString(False)
        Select Case mode
            Case 0
                ' tested
                slStVt.Utils.DisplayStyle = flexStyle
            Case 1
                ' tested
                slStVt.Utils.PrintStyle = flexStyle
            Case 2
                ' nothing to do : usage :  to use flexStyle after calling this form in mode 2)
        End Select
    End Sub

    Private Sub btDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDefault.Click
        ' reload default styles
        Select Case mode
            Case 0
                ' tested
                slStVt.Utils.DisplayStyle = Nothing
            Case 1
                ' tested
                slStVt.Utils.PrintStyle = Nothing
            Case 2
                ' nothing to do : usage :  to use flexStyle after calling this form in mode 2)
        End Select
        ' In mode 2 this reparses flexStyle, which drops any edits made since the last OK.
        LoadGrid()
    End Sub

    Private Sub btDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDisplay.Click
        ' Shows the current serialized styles one entry per line. The text is only displayed and
        ' never parsed back.
        tbStyle.Text = flex.Styles.BuildString(False).Replace(vbTab, vbCrLf)
    End Sub
End Class
