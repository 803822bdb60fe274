' Lets the user pick a label format either from the editor-defined labels of cEtiqManager or from
' the .fab files in the Etiq folder beside the executable, and stores the choice in the MyPoste
' settings. ShowDialog decides which radio option to check. Checking one raises its CheckedChanged
' handler, which rebinds the single lstFormat list to that source and remembers the other source's
' selected index. SelectEditorFormat can set cancelLaunch while ShowDialog is still running; in
' that case the form is never shown and that result is returned. OK runs ValidateForm, which
' writes the selection back or keeps the dialog open when the port check fails.
Imports Syvoza.slBase
Imports Syvoza.slTools

Public Class frmDefaultEtiq
    Private etiqMgr As cEtiqManager
    Private fileFormatList As New ArrayList()
    Private typeEtiq As typeEtiqEnum
    Private EtiqFileDirectory As String = System.Windows.Forms.Application.StartupPath & "\Etiq"
    ''' <summary>
    ''' Selected positions remembered when the list switches source, so switching back restores
    ''' them; -1 means none.
    ''' </summary>
    Private keepEditorIndex As Integer = -1
    Private keepFileIndex As Integer = -1
    ''' <summary>
    ''' None lets ShowDialog display the form; Retry or Abort set during setup is returned instead.
    ''' </summary>
    Private cancelLaunch As DialogResult = DialogResult.None
    Public Shadows Function ShowDialog(ByVal typeEtiq As typeEtiqEnum) As DialogResult
        Me.typeEtiq = typeEtiq

        ' The fidel and colis types only use editor formats, so the file option and the port are
        ' disabled.
        If typeEtiq = typeEtiqEnum.fidel OrElse typeEtiq = typeEtiqEnum.colis Then
            rbFormatFile.Enabled = False
            UcPrinterPort1.Enabled = False
            ' Checking the button raises CheckedChanged, which loads the editor list; the file
            ' option is disabled first, so an empty editor list cannot fall back to it.
            rbFormatEditor.Checked = True

        Else
            UcPrinterPort1.PortName = slBase.defs.MyPoste.ProductEtiqFileFormatPort
            If InitFileList() Then
                ' Restores the last saved format type; Case Else checks neither option.
                Select Case slBase.defs.MyPoste.TypeFormatEtiqProduct
                    Case TypeFormatEtiq.Editor
                        rbFormatEditor.Checked = True
                    Case TypeFormatEtiq.File
                        rbFormatFile.Checked = True
                    Case Else
                End Select
            Else
                ' InitFileList has already disabled the file option because no .fab file was
                ' found.
                rbFormatEditor.Checked = True
            End If
        End If
        ' The CheckedChanged handlers run synchronously inside the assignments above, so
        ' cancelLaunch already holds any result set by SelectEditorFormat.
        If cancelLaunch = DialogResult.None Then
            Return MyBase.ShowDialog()
        Else
            Return cancelLaunch
        End If
    End Function
    Private Function InitFileList() As Boolean
        Dim fileName As String
        If My.Computer.FileSystem.DirectoryExists(EtiqFileDirectory) Then
            ' Each top-level .fab file becomes an item whose LongName is the full path and whose
            ' ShortName is the name without extension; a newly created directory leaves the list
            ' empty.
            For Each fileName In My.Computer.FileSystem.GetFiles(EtiqFileDirectory, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.fab")
                fileFormatList.Add(New FileFormatItem(fileName, System.IO.Path.GetFileNameWithoutExtension(fileName)))
            Next
        Else
            My.Computer.FileSystem.CreateDirectory(EtiqFileDirectory)
        End If
        If fileFormatList.Count = 0 Then
            rbFormatFile.Enabled = False
            UcPrinterPort1.Enabled = False
            Return False
        Else
            Return True
        End If
    End Function
    Private Sub SelectEditorFormat()
        ' Saved before the list is rebound, because rebinding changes SelectedIndex.
        keepFileIndex = lstFormat.SelectedIndex
        Dim formId As Integer
        ' The manager is built only once; on later calls formId stays 0, so the remembered editor
        ' index is restored.
        If etiqMgr Is Nothing Then
            etiqMgr = New cEtiqManager(typeEtiq)

            If etiqMgr.etiqListArray.Count = 0 Then

                If slBase.defs.MyPoste.IsCentral Then
                    Select Case Syvoza.slTools.SyvozaMessage.Show(My.Resources.TxtAucuneEtiquetteNAEteDefinieVoulezVousLancerLEditeur, _
                        My.Resources.TitleEtiquettes, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        Case DialogResult.Yes
                            ' Retry is returned to the caller without the form being shown.
                            cancelLaunch = DialogResult.Retry
                            Return
                        Case Else
                            If rbFormatFile.Enabled Then
                                ' The editor option is disabled so it cannot be chosen again;
                                ' checking the file option runs SelectFileFormat.
                                rbFormatEditor.Enabled = False
                                rbFormatFile.Checked = True
                            Else
                                cancelLaunch = DialogResult.Abort
                            End If
                            Return
                    End Select
                Else
                    cancelLaunch = DialogResult.Abort
                    Return
                End If

            End If
            Select Case typeEtiq
                Case typeEtiqEnum.product
                    formId = slBase.defs.MyPoste.DefaultProductEtiq
                Case typeEtiqEnum.fidel
                    formId = slBase.defs.MyPoste.DefaultFidelEtiq
                Case typeEtiqEnum.colis
                    formId = slBase.defs.MyPoste.DefaultColisEtiq
            End Select
        End If

        lstFormat.DataSource = etiqMgr.etiqListArray
        lstFormat.DisplayMember = "Value"
        lstFormat.ValueMember = "ID"
        ' A stored default of 0 falls back to the remembered index, which is -1 before any
        ' selection; otherwise the item whose ID matches is selected.
        If formId = 0 Then
            lstFormat.SelectedIndex = keepEditorIndex
        Else
            lstFormat.SelectedValue = formId
        End If

    End Sub
    Private Sub SelectFileFormat()
        keepEditorIndex = lstFormat.SelectedIndex
        lstFormat.DataSource = fileFormatList
        lstFormat.DisplayMember = "ShortName"
        lstFormat.ValueMember = "LongName"
        ' With no remembered index, the saved default path is tried; if it matches no file, the
        ' first file is selected and the stale default is cleared.
        If keepFileIndex <> -1 Then
            lstFormat.SelectedIndex = keepFileIndex
        Else
            If Not slBase.defs.MyPoste.DefaultProductEtiqFileFormat.Length = 0 Then
                lstFormat.SelectedValue = slBase.defs.MyPoste.DefaultProductEtiqFileFormat
                If lstFormat.SelectedIndex = -1 Then
                    lstFormat.SelectedIndex = 0
                    slBase.defs.MyPoste.DefaultProductEtiqFileFormat = ""
                End If
            End If
        End If
    End Sub
    Private Sub ValidateForm()
        If rbFormatEditor.Checked Then
            slBase.defs.MyPoste.TypeFormatEtiqProduct = TypeFormatEtiq.Editor
            Select Case typeEtiq
                Case typeEtiqEnum.product
                    slBase.defs.MyPoste.DefaultProductEtiq = lstFormat.SelectedValue
                Case typeEtiqEnum.fidel
                    slBase.defs.MyPoste.DefaultFidelEtiq = lstFormat.SelectedValue
                Case typeEtiqEnum.colis
                    slBase.defs.MyPoste.DefaultColisEtiq = lstFormat.SelectedValue
            End Select
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            ' A failed port check sets DialogResult to None, which keeps the dialog open.
            If UcPrinterPort1.CheckPort Then
                slBase.defs.MyPoste.ProductEtiqFileFormatPort = UcPrinterPort1.PortName
                slBase.defs.MyPoste.TypeFormatEtiqProduct = TypeFormatEtiq.File
                ' SelectedValue is the full path, because LongName is the ValueMember.
                slBase.defs.MyPoste.DefaultProductEtiqFileFormat = lstFormat.SelectedValue
                DialogResult = Windows.Forms.DialogResult.OK
            Else
                DialogResult = Windows.Forms.DialogResult.None
            End If
        End If

    End Sub
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateForm()
    End Sub
    Private Class FileFormatItem
        Private mShortName As String
        Private mLongName As String
        Public Sub New(ByVal strlongName As String, ByVal strShortName As String)
            mShortName = strShortName
            mLongName = strlongName
        End Sub

        Public ReadOnly Property ShortName() As String
            Get
                Return mShortName
            End Get
        End Property
        Public ReadOnly Property LongName() As String
            Get
                Return mLongName
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return Me.ShortName & " - " & Me.LongName
        End Function

    End Class

  
    Private Sub rbFormatEditor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFormatEditor.CheckedChanged
        If rbFormatEditor.Checked Then
            SelectEditorFormat()

        End If
    End Sub

    Private Sub rbFormatFile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFormatFile.CheckedChanged
        If rbFormatFile.Checked Then
            SelectFileFormat()

        End If
    End Sub
End Class
