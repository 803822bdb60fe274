''' <summary>
''' Lets the user view and edit the tracing settings of several programs through their XML
''' .exe.config files. On load, one config file per program is parsed into a CTraceOpt held in the
''' traceOpt table, keyed by progList, with Nothing stored where the file is missing. Choosing a
''' radio button copies that program's entry into the form controls, and unchecking it copies the
''' controls back into the entry. OK saves the program still on screen, then writes every
''' non-Nothing entry back into its file(s), changing only the nodes that already exist.
''' </summary>
Public Class frmTraceActivation
    ''' <summary>
    ''' Holds one program's trace settings; the initial values are the defaults kept for any setting
    ''' whose node is absent from the file.
    ''' </summary>
    Private Class CTraceOpt
        Public enable As Boolean = False
        Public level As Integer = 4
        Public traceFlow As Boolean = False
        Public flush As Boolean = True
        Public devException As Boolean = False
        Public indent As Integer = 4
    End Class

    ''' <summary>
    ''' Always holds one entry per program after ReadTraceOptions, including Nothing values, so
    ''' lookups never miss; a second call would throw because Add rejects duplicate keys.
    ''' </summary>
    Private traceOpt As New Hashtable        ' Liste des options de trace par programme
    ''' <summary>
    ''' Records which program's values are currently on screen, so btOK can save them, since that
    ''' radio button is never unchecked before closing.
    ''' </summary>
    Private currentOption As progList = progList.NoProgram     ' Prog courant

    Private Enum progList
        NoProgram
        progDetail
        progImport
        progAdmin
        progCaisse
        progEtiq
    End Enum

    Private Sub frmTraceActivation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Lecture du fichier de configuration
        If ReadTraceOptions() Then
            ' Picks the first program with a readable file, in enum order; setting Checked raises
            ' the matching CheckedChanged handler, which fills the controls.
            If traceOpt(progList.progDetail) IsNot Nothing Then
                currentOption = progList.progDetail
                rbDetail.Checked = True
            ElseIf traceOpt(progList.progImport) IsNot Nothing Then
                currentOption = progList.progImport
                rbImport.Checked = True
            ElseIf traceOpt(progList.progAdmin) IsNot Nothing Then
                currentOption = progList.progAdmin
                rbAdmin.Checked = True
            ElseIf traceOpt(progList.progCaisse) IsNot Nothing Then
                currentOption = progList.progCaisse
                rbCaisse.Checked = True
            ElseIf traceOpt(progList.progEtiq) IsNot Nothing Then
                currentOption = progList.progEtiq
                rbEtiq.Checked = True
            End If
        Else
            ' No file was found at all, so there is nothing to edit and the options group is
            ' locked.
            Me.gbOpt.Enabled = False
            currentOption = progList.NoProgram
        End If
    End Sub

    ''' <summary>
    ''' Returns True when at least one config file was found; each missing file disables its radio
    ''' button so its Nothing entry can never be displayed or saved.
    ''' </summary>
    Private Function ReadTraceOptions() As Boolean
        ReadTraceOptions = False

        Dim tmpOpt As CTraceOpt

        tmpOpt = ReadTraceOpt("detail.exe.config")
        traceOpt.Add(progList.progDetail, tmpOpt)
        If tmpOpt Is Nothing Then
            rbDetail.Enabled = False
        Else
            ReadTraceOptions = True
        End If

        tmpOpt = ReadTraceOpt("import.exe.config")
        traceOpt.Add(progList.progImport, tmpOpt)
        If tmpOpt Is Nothing Then
            rbImport.Enabled = False
        Else
            ReadTraceOptions = True
        End If

        tmpOpt = ReadTraceOpt("admin.exe.config")
        traceOpt.Add(progList.progAdmin, tmpOpt)
        If tmpOpt Is Nothing Then
            rbAdmin.Enabled = False
        Else
            ReadTraceOptions = True
        End If

        tmpOpt = ReadTraceOpt("caisse.exe.config")
        traceOpt.Add(progList.progCaisse, tmpOpt)
        If tmpOpt Is Nothing Then
            rbCaisse.Enabled = False
        Else
            ReadTraceOptions = True
        End If

        tmpOpt = ReadTraceOpt("etiq.exe.config")
        traceOpt.Add(progList.progEtiq, tmpOpt)
        If tmpOpt Is Nothing Then
            rbEtiq.Enabled = False
        Else
            ReadTraceOptions = True
        End If

    End Function

    ''' <summary>
    ''' Import settings are read from one file but copied to five import config files; a file that
    ''' does not exist is skipped by WriteTraceOpt.
    ''' </summary>
    Private Sub WriteTraceOptions()

        If traceOpt(progList.progDetail) IsNot Nothing Then
            WriteTraceOpt(progList.progDetail, "detail.exe.config")
        End If

        If traceOpt(progList.progImport) IsNot Nothing Then
            WriteTraceOpt(progList.progImport, "import.exe.config")
            WriteTraceOpt(progList.progImport, "import_150_20.exe.config")
            WriteTraceOpt(progList.progImport, "Import_150_50.exe.config")
            WriteTraceOpt(progList.progImport, "import_50_20.exe.config")
            WriteTraceOpt(progList.progImport, "import_50_50.exe.config")
        End If

        If traceOpt(progList.progAdmin) IsNot Nothing Then
            WriteTraceOpt(progList.progAdmin, "admin.exe.config")
        End If

        If traceOpt(progList.progCaisse) IsNot Nothing Then
            WriteTraceOpt(progList.progCaisse, "caisse.exe.config")
        End If

        If traceOpt(progList.progEtiq) IsNot Nothing Then
            WriteTraceOpt(progList.progEtiq, "etiq.exe.config")
        End If

    End Sub

    ''' <summary>
    ''' Returns Nothing only when the file is not found; any other load or parse error propagates to
    ''' the caller. Relative names resolve against the current working directory. Each setting is
    ''' taken from the first matching node under the root, e.g. a file with no traceLevel entry
    ''' keeps level 4.
    ''' </summary>
    Private Function ReadTraceOpt(ByVal fileName As String) As CTraceOpt

        Dim xdoc As New Xml.XmlDocument

        Dim curNode As Xml.XmlNode

        Dim tOpt As New CTraceOpt

        Try
            xdoc.Load(fileName)
        Catch ex As System.IO.FileNotFoundException
            Return Nothing
        End Try

        curNode = xdoc.DocumentElement.SelectSingleNode("descendant::add[@name='enable']")
        If curNode IsNot Nothing Then
            ' The string-to-Boolean conversion accepts "True"/"False" and numeric text, so the
            ' "-1"/"0" written by WriteTraceOpt reads back correctly.
            tOpt.enable = CType(curNode.Attributes("value").Value, Boolean)
        End If

        curNode = xdoc.DocumentElement.SelectSingleNode("descendant::add[@name='traceFlow']")
        If curNode IsNot Nothing Then
            tOpt.traceFlow = CType(curNode.Attributes("value").Value, Boolean)
        End If

        curNode = xdoc.DocumentElement.SelectSingleNode("descendant::add[@name='traceLevel']")
        If curNode IsNot Nothing Then
            tOpt.level = CType(curNode.Attributes("value").Value, Integer)
        End If

        ' The trace element is expected to carry both autoflush and indentsize attributes;
        ' autoflush is compared case-insensitively, and any value other than "true" means False.
        curNode = xdoc.DocumentElement.SelectSingleNode("descendant::trace")
        If curNode IsNot Nothing Then
            If curNode.Attributes("autoflush").Value.ToLower = "true" Then
                tOpt.flush = True
            Else
                tOpt.flush = False
            End If

            tOpt.indent = CType(curNode.Attributes("indentsize").Value, Integer)
        End If

        ' Only the value "developer", in any case, turns developer exception display on.
        curNode = xdoc.DocumentElement.SelectSingleNode("descendant::add[@key = 'DisplayExceptions']")
        If curNode IsNot Nothing Then
            If curNode.Attributes("value").Value.ToLower = "developer" Then
                tOpt.devException = True
            Else
                tOpt.devException = False
            End If
        End If

        Return tOpt
    End Function

    ''' <summary>
    ''' Edits only nodes that already exist, so a file lacking a setting is never given one, and
    ''' saves the document even if nothing matched.
    ''' </summary>
    Private Sub WriteTraceOpt(ByVal prog As progList, ByVal filename As String)
        Dim xdoc As New Xml.XmlDocument

        Dim curNode As Xml.XmlNode

        Dim tOpt As CTraceOpt = traceOpt(prog)

        Try
            xdoc.Load(filename)
        Catch ex As IO.FileNotFoundException
            ' Pas de fichier de configuration, on ne fait rien
            Exit Sub
        End Try

        curNode = xdoc.DocumentElement.SelectSingleNode("descendant::add[@name='enable']")
        If curNode IsNot Nothing Then
            ' CInt on a Boolean gives -1 for True and 0 for False, so the attribute receives "-1"
            ' or "0".
            curNode.Attributes("value").Value = CInt(tOpt.enable)
        End If


        curNode = xdoc.DocumentElement.SelectSingleNode("descendant::add[@name='traceFlow']")
        If curNode IsNot Nothing Then
            curNode.Attributes("value").Value = CInt(tOpt.traceFlow)
        End If

        curNode = xdoc.DocumentElement.SelectSingleNode("descendant::add[@name='traceLevel']")
        If curNode IsNot Nothing Then
            curNode.Attributes("value").Value = tOpt.level.ToString()
        End If

        curNode = xdoc.DocumentElement.SelectSingleNode("descendant::trace")
        If curNode IsNot Nothing Then
            If tOpt.flush Then
                curNode.Attributes("autoflush").Value = "true"
            Else
                curNode.Attributes("autoflush").Value = "false"
            End If

            ' The indent is not shown on the form, so the value read from the file is written back
            ' unchanged.
            curNode.Attributes("indentsize").Value = tOpt.indent.ToString()
        End If

        curNode = xdoc.DocumentElement.SelectSingleNode("descendant::add[@key = 'DisplayExceptions']")
        If curNode IsNot Nothing Then
            If tOpt.devException Then
                curNode.Attributes("value").Value = "developer"
            Else
                ' Turning the option off clears the value instead of removing the node.
                curNode.Attributes("value").Value = ""
            End If
        End If

        xdoc.Save(filename)
    End Sub

    ''' <summary>
    ''' Only called for programs whose entry is not Nothing, since the radio buttons of missing
    ''' files are disabled; indent has no control here.
    ''' </summary>
    Private Sub DisplayConfigInfo(ByVal prog As progList)

        With CType(traceOpt(prog), CTraceOpt)
            chkActive.Checked = .enable
            chkAutoFlush.Checked = .flush
            chkDisplayExc.Checked = .devException
            chkTraceFlow.Checked = .traceFlow
            ' The Integer level is implicitly converted to text for the box.
            txtLevel.Text = .level
        End With

    End Sub

    ''' <summary>
    ''' Mirror of DisplayConfigInfo: writes the form state into the shared CTraceOpt object itself,
    ''' so the change is visible to WriteTraceOptions without reassigning the table entry.
    ''' </summary>
    Private Sub SaveConfigInfo(ByVal prog As progList)

        With CType(traceOpt(prog), CTraceOpt)
            .enable = chkActive.Checked
            .flush = chkAutoFlush.Checked
            .devException = chkDisplayExc.Checked
            .traceFlow = chkTraceFlow.Checked
            ' An empty or non-numeric level makes CInt throw; the previous level is then kept.
            Try
                .level = CInt(txtLevel.Text)
            Catch ex As InvalidCastException
            End Try
        End With

    End Sub

    ''' <summary>
    ''' The same pattern is used by all five radio handlers: on check, show that program and record
    ''' it as current; on uncheck, save the form back into that program's entry.
    ''' </summary>
    Private Sub rbDetail_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbDetail.CheckedChanged
        If rbDetail.Checked Then
            DisplayConfigInfo(progList.progDetail)
            currentOption = progList.progDetail
        Else
            SaveConfigInfo(progList.progDetail)
        End If
    End Sub

    Private Sub rbImport_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbImport.CheckedChanged
        If rbImport.Checked Then
            DisplayConfigInfo(progList.progImport)
            currentOption = progList.progImport
        Else
            SaveConfigInfo(progList.progImport)
        End If
    End Sub

    Private Sub rbCaisse_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCaisse.CheckedChanged
        If rbCaisse.Checked Then
            DisplayConfigInfo(progList.progCaisse)
            currentOption = progList.progCaisse
        Else
            SaveConfigInfo(progList.progCaisse)
        End If
    End Sub

    Private Sub rbEtiq_CheckedChanged(sender As Object, e As EventArgs) Handles rbEtiq.CheckedChanged
        If rbEtiq.Checked Then
            Call DisplayConfigInfo(progList.progEtiq)
            currentOption = progList.progEtiq
        Else
            Call SaveConfigInfo(progList.progEtiq)
        End If
    End Sub

    Private Sub rbAdmin_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAdmin.CheckedChanged
        If rbAdmin.Checked Then
            DisplayConfigInfo(progList.progAdmin)
            currentOption = progList.progAdmin
        Else
            SaveConfigInfo(progList.progAdmin)
        End If
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click

        ' NoProgram means nothing was loaded, so there is no entry to save into.
        If currentOption <> progList.NoProgram Then
            SaveConfigInfo(currentOption)
        End If

        WriteTraceOptions()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Setting chkActive from DisplayConfigInfo also fires this, so the detail group follows each
    ''' program's enable flag as programs are switched.
    ''' </summary>
    Private Sub chkActive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkActive.CheckedChanged
        If chkActive.Checked Then
            gbTraceDetail.Enabled = True
        Else
            gbTraceDetail.Enabled = False
        End If
    End Sub
End Class
