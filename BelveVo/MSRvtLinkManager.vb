' Lets the user create, connect, detach and save a link settings file that ties a Revit model to a
' RenleDor model, and shows which side has exported revisions not yet imported by the other. The
' LinkFileName setter is the main entry: it loads the file through LoadSoapData, rejects older
' link versions, syncs the radio buttons and stamps the current model path into CurRevitFile or
' CurMSFile, chosen by FromRevit. SaveSoapData writes mLink back to mLinkFileName, and the button
' handlers then raise SaveLinkInModelFile with that path. The action buttons do no work
' themselves: they record an Actions value in action and close the form with DialogResult OK,
' leaving action, Link and StandaloneExchFile for whoever showed the form.
Imports System.IO
Imports System.Xml.Serialization
Public Class MSRvtLinkManager

    ''' <summary>
    ''' Path of the connected link file. Nothing or empty means no link, and both UpdateLinkStatLbl
    ''' and SaveSoapData test for that.
    ''' </summary>
    Dim mLinkFileName As String
    ''' <summary>
    ''' Folder the file dialogs open in. It follows the link file's folder, or the model's folder
    ''' when a link is rejected.
    ''' </summary>
    Dim mInitalPath As String
    ''' <summary>
    ''' Chooses which side this form serves: true uses RevitFileName and CurRevitFile, false uses
    ''' MSFileName and CurMSFile, along with the matching revision counters.
    ''' </summary>
    Public FromRevit As Boolean
    Public RevitFileName As String = ""
    Public MSFileName As String = ""
    ''' <summary>
    ''' Raised with the link file path after the New, Connect, Remove and Save buttons write the
    ''' file. Saves made inside the LinkFileName setter and by SaveLinkFromApp do not raise it.
    ''' </summary>
    Public Event SaveLinkInModelFile As SaveLinkDg
    Public Metric_Lib_Path As String
    Public BeamsBraceList As ArrayList
    Public ColumnsList As ArrayList
    Private mLink As LinkSettings
    ''' <summary>
    ''' True while the LinkFileName setter sets the radio buttons, so their CheckedChanged handler
    ''' does not write SelectedElems back into the link.
    ''' </summary>
    Private SettingUp As Boolean
    ''' <summary>
    ''' Load resets this to Cancel, and each action button overwrites it just before closing. It is
    ''' the only way to tell a real action from a plain close, because FormClosing always reports
    ''' OK.
    ''' </summary>
    Public action As Actions
    Public Enum Actions
        Cancel
        SubmitChanges
        GetChanges
        ExportStandAloneFile
        ImportFiletoNewModel
        ChooseIDs
    End Enum
    Public Delegate Sub SaveLinkDg(ByVal fileName As String)
    Public StandaloneExchFile As String
    ''' <summary>
    ''' When true, Panel1 and SubmitChanges stay disabled, the update button offers to create a new
    ''' model, and importing an exchange file is enabled.
    ''' </summary>
    Public NewFile As Boolean
    Dim LastpathSelected As String = ""
    Dim LastFamilyPathSelected As String = ""
    ''' <summary>
    ''' Loaded link files must carry at least this number, and an exchange file must match it
    ''' exactly in CheckMSRFileVerNo. sLinkVerNo is used only in message text.
    ''' </summary>
    Private LinkVerNo As Integer = LinkSettings.CurrentLinkVerNo
    Private sLinkVerNo As String = "15.02.01"

    ''' <summary>
    ''' Returns Nothing after a link is rejected, declined or removed, because each of those paths
    ''' clears mLink.
    ''' </summary>
    Public ReadOnly Property Link As LinkSettings
        Get
            Return mLink
        End Get
    End Property

    Private Sub NewLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewLink.Click
        '.mrlnk
        SaveFileDialog1.Filter = "MRLnk files(*.MRLnk)|*.MRLnk|All files(*.*)|*.*"
        ' CheckFileExists is off because the chosen path names a file that has not been created
        ' yet.
        SaveFileDialog1.DefaultExt = "MRLnk"
        SaveFileDialog1.CheckFileExists = False
        SaveFileDialog1.InitialDirectory = mInitalPath
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The new link is stamped with both current model paths, so each side later sees which
            ' model it belongs to.
            mLink = New LinkSettings
            mLink.Initialise()
            RadioButton1.Checked = True
            mLink.SelectedElems = False
            mLink.CurRevitFile = RevitFileName
            mLink.CurMSFile = MSFileName
            ' mLinkFileName must be set before SaveSoapData, which writes only to that path and
            ' does nothing while it is empty.
            mLinkFileName = SaveFileDialog1.FileName
            mInitalPath = Path.GetDirectoryName(mLinkFileName)
            UpdateLinkStatLbl()
            ' The file is written at once, so it exists on disk before subscribers are handed its
            ' path.
            SaveSoapData(mLink)
            RaiseEvent SaveLinkInModelFile(mLinkFileName)
            ' Once a link exists, only Remove stays usable among the link buttons, and Panel1
            ' stays off for a new model.
            Panel1.Enabled = Not NewFile
            NewLink.Enabled = False
            ConnectExistLink.Enabled = False
            RemoveLink.Enabled = True
            GroupBox2.Enabled = True
        End If
    End Sub

    Private Sub ConnectExisting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectExistLink.Click
        'Open file dialog and chooose file
        OpenFileDialog1.Filter = "MRLnk files(*.MRLnk)|*.MRLnk|All files(*.*)|*.*"
        OpenFileDialog1.DefaultExt = "MRLnk"
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.InitialDirectory = mInitalPath
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            'Check If MSRLink file is connected to this model. If Not
            'ask user if they definatley what to link the model/selection to an existing link settings file

            Dim newLinkFileName As String = OpenFileDialog1.FileName
            ' The candidate file is loaded only to inspect its recorded connection. mLink is not
            ' replaced until the user agrees. A file that is not a link file is refused here.
            Dim tlink As LinkSettings
            Try
                tlink = LoadSoapData(newLinkFileName)
            Catch ex As InvalidOperationException
                TextBox1.Text = newLinkFileName.Trim & " is not a valid link file or is missing"
                Exit Sub
            End Try
            ' Yes by default, so the user is asked only when the file records a different,
            ' non-empty model path for this side. For example, with FromRevit and CurRevitFile
            ' "A.rvt" while RevitFileName is "B.rvt", the question is shown; with an empty
            ' CurRevitFile it is not.
            Dim result As DialogResult = Windows.Forms.DialogResult.Yes
            If FromRevit Then
                If tlink.CurRevitFile <> RevitFileName And tlink.CurRevitFile IsNot Nothing AndAlso tlink.CurRevitFile <> "" Then
                    result = MessageBox.Show("The selected MSRLink file is connected to a different Revit model " & vbCr & vbCr & tlink.CurRevitFile & vbCr & vbCr & "Do you wish to proceed with the Link and overwrite the current connection?", "RenleDor Revit Link", System.Windows.Forms.MessageBoxButtons.YesNo)
                End If
            Else
                If tlink.CurMSFile <> MSFileName And tlink.CurMSFile IsNot Nothing AndAlso tlink.CurMSFile <> "" Then
                    result = MessageBox.Show("The selected MSRLink file is connected to a different RenleDor model " & vbCr & vbCr & tlink.CurMSFile & vbCr & vbCr & "Do you wish to proceed with the Link and overwrite the current connection?", "RenleDor Revit Link", System.Windows.Forms.MessageBoxButtons.YesNo)
                End If
            End If
            If result = Windows.Forms.DialogResult.Yes Then
                ' The LinkFileName setter loads mLink from the file and checks its version. A file
                ' it rejects leaves no link and its message stands; nothing is stamped or saved.
                LinkFileName = newLinkFileName
                If mLink Is Nothing Then Exit Sub
                ' The setter has already stamped and saved when the path differed. These steps
                ' stamp and save again regardless, then notify subscribers.
                mInitalPath = Path.GetDirectoryName(newLinkFileName)
                If FromRevit Then
                    mLink.CurRevitFile = RevitFileName
                Else
                    mLink.CurMSFile = MSFileName
                End If
                SaveSoapData(mLink)
                RaiseEvent SaveLinkInModelFile(mLinkFileName)
            Else
                ' Declining leaves the form without a link object; the status label is refreshed
                ' in both cases.
                mLink = Nothing
            End If

            UpdateLinkStatLbl()
        End If
    End Sub
    Public Property LinkFileName As String
        Get
            Return mLinkFileName
        End Get
        Set(ByVal value As String)
            Dim ValidLink As Boolean = False
            ' Only an existing path that ends exactly in "MRLnk" is accepted; the comparison is
            ' case-sensitive, so ".mrlnk" is refused. Exceptions from LoadSoapData are not caught
            ' here.
            If value.EndsWith("MRLnk") AndAlso File.Exists(value) Then
                ValidLink = True
                mLinkFileName = value
                mLink = LoadSoapData(mLinkFileName)
                ' A Nothing result from deserialising is replaced by a freshly initialised link
                ' rather than rejected.
                If mLink Is Nothing Then
                    mLink = New LinkSettings
                    mLink.Initialise()
                ElseIf mLink.LinkVerNo < LinkVerNo Then
                    ValidLink = False
                    TextBox1.Text = value.Trim & " is a link file from an older version of the link manager and it not compatible with with version. Please create a new link file."
                End If

                If ValidLink Then
                    UpdateLinkStatLbl()
                    SettingUp = True
                    ' The two radio buttons mirror SelectedElems, and SettingUp keeps the handler
                    ' from echoing the change back.
                    RadioButton1.Checked = Not mLink.SelectedElems
                    RadioButton2.Checked = mLink.SelectedElems
                    SettingUp = False
                    ChooseSel.Enabled = RadioButton2.Checked
                    mInitalPath = Path.GetDirectoryName(mLinkFileName)
                    If FromRevit Then
                        ' The model path is stamped and saved only when it differs, so
                        ' reconnecting the same model leaves the file untouched.
                        If mLink.CurRevitFile <> RevitFileName Then
                            mLink.CurRevitFile = RevitFileName
                            SaveSoapData(mLink)
                        End If
                    Else
                        If mLink.CurMSFile <> MSFileName Then
                            mLink.CurMSFile = MSFileName
                            SaveSoapData(mLink)
                        End If
                    End If
                End If
            Else
                ' For an existing model, the dialogs fall back to the model's folder when the
                ' model file exists on disk.
                If Not NewFile Then
                    If FromRevit Then
                        If File.Exists(RevitFileName) Then
                            mInitalPath = Path.GetDirectoryName(RevitFileName)
                        End If
                    Else
                        If File.Exists(MSFileName) Then
                            mInitalPath = Path.GetDirectoryName(MSFileName)
                        End If
                    End If
                End If

                TextBox1.Text = value.Trim & " is not a valid link file or is missing"

            End If
            If Not ValidLink Then
                ' A rejected file leaves no link, so the label and later saves do not reach it.
                mLinkFileName = ""
                mLink = Nothing
            End If
            ' A valid link enables Remove and the settings groups; no link enables only New and
            ' Connect.
            Panel1.Enabled = ValidLink And Not NewFile
            NewLink.Enabled = Not ValidLink
            ConnectExistLink.Enabled = Not ValidLink
            RemoveLink.Enabled = ValidLink
            GroupBox2.Enabled = ValidLink
        End Set
    End Property

    ''' <summary>
    ''' Builds the multi-line status text from mLink and mLinkFileName, and enables the update
    ''' button when the other side has exported a revision newer than the last one imported here. It
    ''' reads mLink whenever mLinkFileName is non-empty.
    ''' </summary>
    Sub UpdateLinkStatLbl()
        If mLinkFileName Is Nothing OrElse mLinkFileName = "" Then
            TextBox1.Text = "No valid link file found"
        Else
            TextBox1.Text = "Connected to " & mLinkFileName.Trim

            SubmitChanges.Enabled = Not NewFile
            If NewFile Then
                UpdateModel.Text = "Create New Model from Link"
            Else
                UpdateModel.Text = "Update Model from Link"
            End If

            If FromRevit Then
                If mLink.CurMSFile Is Nothing OrElse mLink.CurMSFile = "" Then
                    TextBox1.Text += vbCr & "No RenleDor model connected."
                Else
                    TextBox1.Text += " with RenleDor model " & mLink.CurMSFile
                End If
                ' For example, MSRevNoExported 3 and MSRevNoImportedtoRvt 2 enable the button and
                ' add "DordeNix Rev. No. 3 not yet imported to Revit."
                UpdateModel.Enabled = mLink.MSRevNoExported > mLink.MSRevNoImportedtoRvt
                ' For a new model, any exported revision above 0 is enough to offer creating the
                ' model, whatever was imported before.
                If NewFile And mLink.MSRevNoExported > 0 Then
                    UpdateModel.Text = "Create New Model from Link"
                    UpdateModel.Enabled = True
                End If

            Else
                If mLink.CurRevitFile Is Nothing OrElse mLink.CurRevitFile = "" Then
                    TextBox1.Text += vbCrLf & "No Revit model connected."
                Else
                    TextBox1.Text += " with Revit model " & mLink.CurRevitFile
                End If
                UpdateModel.Enabled = mLink.RvtRevNoExported > mLink.RvtRevNoImportedtoMS
                If NewFile And mLink.RvtRevNoExported > 0 Then
                    UpdateModel.Text = "Create New Model from Link"
                    UpdateModel.Enabled = True
                End If

            End If

            If mLink.RvtRevNoExported > 0 Then
                TextBox1.Text += vbCrLf & "Revit Rev. No. " & mLink.RvtRevNoExported.ToString & IIf(mLink.RvtRevNoExported > mLink.RvtRevNoImportedtoMS, " not yet", " has been") & " imported to MS."
            End If
            If mLink.MSRevNoExported > 0 Then
                TextBox1.Text += vbCrLf & "DordeNix Rev. No. " & mLink.MSRevNoExported.ToString & IIf(mLink.MSRevNoExported > mLink.MSRevNoImportedtoRvt, " not yet", " has been") & " imported to Revit."
            End If
        End If

        ' Set outside the branch, so it follows NewFile whether or not a link is connected.
        ImportExchFileToNewModel.Enabled = NewFile
    End Sub

    ''' <summary>
    ''' The data always goes to mLinkFileName, not to a path taken from o. The file is overwritten;
    ''' with no link file nothing is written.
    ''' </summary>
    Sub SaveSoapData(ByVal o As LinkSettings)

        If o Is Nothing OrElse String.IsNullOrEmpty(mLinkFileName) Then Exit Sub

        'Write string to file
        If o.SelectedIds Is Nothing OrElse o.SelectedIds.Length = 0 Then
            RadioButton1.Checked = True
        End If

        ' StreamWriter replaces any existing content at this path.
        Dim file As New System.IO.StreamWriter(mLinkFileName)
        Dim writer As XmlSerializer = New XmlSerializer(o.GetType())
        writer.Serialize(file, o)
        file.Close()

    End Sub

    ''' <summary>
    ''' The file is opened read-only and closed again even when XmlSerializer throws on
    ''' malformed content rather than returning Nothing.
    ''' </summary>
    Function LoadSoapData(ByVal lnkfile As String) As LinkSettings
        Dim o As LinkSettings
        ' Exceptions propagate to the caller: ConnectExisting_Click catches
        ' InvalidOperationException, while the LinkFileName setter catches none.
        Using file As System.IO.FileStream = New System.IO.FileStream(lnkfile, FileMode.Open, System.IO.FileAccess.Read)

            Dim reader As New System.Xml.Serialization.XmlSerializer(GetType(LinkSettings))
            o = reader.Deserialize(file)
        End Using
        Return o
    End Function

    ''' <summary>
    ''' Clears only this side's model path, saves and notifies while the file name is still set, and
    ''' then drops the link.
    ''' </summary>
    Private Sub RemoveLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveLink.Click
        If FromRevit Then
            mLink.CurRevitFile = ""
        Else
            mLink.CurMSFile = ""
        End If
        SaveSoapData(mLink)
        RaiseEvent SaveLinkInModelFile(mLinkFileName)
        ' The empty name fails validation, which clears mLink and mLinkFileName and re-enables New
        ' and Connect. UpdateLinkStatLbl then replaces the rejection message with "No valid link
        ' file found".
        LinkFileName = ""
        UpdateLinkStatLbl()
    End Sub

    Private Sub SaveLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveLink.Click
        SaveSoapData(mLink)
        RaiseEvent SaveLinkInModelFile(mLinkFileName)
    End Sub

    Private Sub MSRvtLinkManager_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including the title bar, so callers must read action to tell a
        ' cancel from a real request.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub MSRvtLinkManager_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Ensures a link object exists, so the radio handler has something to write to before any
        ' file is chosen.
        If mLink Is Nothing Then
            mLink = New LinkSettings
            mLink.Initialise()
        End If
        action = Actions.Cancel
        ExptStandAlone.Enabled = Not NewFile
        ImportExchFileToNewModel.Enabled = NewFile
    End Sub

    ''' <summary>
    ''' Shared by both radio buttons. Only the button that became checked writes SelectedElems, so
    ''' one click does not produce two writes.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged
        If SettingUp Then Exit Sub
        Dim rb As RadioButton = sender
        If rb.Checked Then
            mLink.SelectedElems = RadioButton2.Checked
        End If
        ChooseSel.Enabled = RadioButton2.Checked
    End Sub

    ''' <summary>
    ''' Like the other action buttons, this only records the request and closes; the selection
    ''' itself happens outside this form.
    ''' </summary>
    Private Sub ChooseSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChooseSel.Click
        DialogResult = Windows.Forms.DialogResult.OK
        action = Actions.ChooseIDs
        Me.Close()
    End Sub

    Private Sub SubmitChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubmitChanges.Click
        DialogResult = Windows.Forms.DialogResult.OK
        action = Actions.SubmitChanges
        Me.Close()
    End Sub

    Private Sub UpdateModel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateModel.Click
        DialogResult = Windows.Forms.DialogResult.OK
        action = Actions.GetChanges
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves without raising SaveLinkInModelFile, and does nothing when no link is held.
    ''' </summary>
    Public Sub SaveLinkFromApp()
        If mLink IsNot Nothing Then SaveSoapData(mLink)
    End Sub

    Private Sub ExptStandAlone_Click(sender As Object, e As System.EventArgs) Handles ExptStandAlone.Click
        DialogResult = Windows.Forms.DialogResult.OK
        action = Actions.ExportStandAloneFile
        Me.Close()
    End Sub

    Private Sub ImportExchFileToNewModel_Click(sender As Object, e As System.EventArgs) Handles ImportExchFileToNewModel.Click
        ' A Revit session imports .MSR exchange files, and the other side imports .RMS files.
        If FromRevit Then
            OpenFileDialog1.Filter = "MSR files(*.MSR)|*.MSR|All files(*.*)|*.*"
            OpenFileDialog1.DefaultExt = "MSR"
        Else
            OpenFileDialog1.Filter = "RMS files(*.RMS)|*.RMS|All files(*.*)|*.*"
            OpenFileDialog1.DefaultExt = "RMS"
        End If

        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.InitialDirectory = mInitalPath
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Only an exact version match is accepted. The chosen path is then kept in
            ' StandaloneExchFile for the caller.
            If CheckMSRFileVerNo(OpenFileDialog1.FileName, LinkVerNo) Then
                StandaloneExchFile = OpenFileDialog1.FileName
                DialogResult = Windows.Forms.DialogResult.OK
                action = Actions.ImportFiletoNewModel
                Me.Close()
            Else
                MessageBox.Show("The file " & OpenFileDialog1.FileName & vbCr & "version is not compatible with version " & sLinkVerNo & " of the RenleDor Revit Link Manager. No import will be performed.", "RenleDor Revit Exchange")
            End If

        End If
    End Sub
    Private Function CheckMSRFileVerNo(ByVal MSRFileName As String, ByVal CurFileVerNo As Integer) As Boolean
        Dim Reader As StreamReader
        Dim FileText As String
        Dim Lines() As String
        Dim FileVerNo As Integer
        Reader = New StreamReader(MSRFileName)

        FileText = Reader.ReadToEnd
        Lines = FileText.Split(vbCr + New String(vbLf.ToCharArray))
        FileVerNo = 0
        ' The version is taken from the line after the "*VERSION" marker, with dots stripped. For
        ' example, "15.02.01" becomes 150201. A line that is not numeric, or a missing one, leaves 0.
        For i = 0 To Lines.Length - 1
            If Lines(i).Trim = "*VERSION" Then
                If Not Lines(i).Contains(".") Then
                    i = i + 1
                End If
                ' Guards the case where the marker is the last line, so there is no line after it
                ' to read.
                If i = Lines.Length Then Exit For
                Dim verline As String
                verline = Lines(i).Replace(".", "")
                Integer.TryParse(verline, FileVerNo)
                Exit For
            End If
        Next
        Reader.Close()
        ' A file with no "*VERSION" marker, or no version after it, leaves FileVerNo at 0, so it
        ' never matches.
        Return FileVerNo = CurFileVerNo
    End Function

End Class
