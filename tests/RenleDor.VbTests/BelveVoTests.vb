Imports System.Xml.Serialization
Imports BelveVo

''' <summary>The Revit link manager dialog, driven through its own handlers on link files made here.</summary>
Public Class BelveVoTests
    Implements IDisposable

    ''' <summary>
    ''' Each test class instance gets its own empty folder under the temp path, so link files that
    ''' one test writes never meet another test's files; Dispose deletes the folder with everything
    ''' in it.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "belvevo-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Collects every path that any manager of the current test raises through SaveLinkInModelFile,
    ''' in order, so tests can check both how many reports came and which paths they held.
    ''' </summary>
    Private ReadOnly reported As New List(Of String)

    Public Sub New()
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    Private Function InDir(name As String) As String
        Return Path.Combine(dir, name)
    End Function

    ''' <summary>
    ''' Sets the side and NewFile first, then the model file of that side, both named tower.* in the
    ''' test folder; the handler is attached before Show, and Show is non-modal, so the test keeps
    ''' control and drives the handlers itself.
    ''' </summary>
    Private Function Manager(fromRevit As Boolean, Optional newFile As Boolean = False) As MSRvtLinkManager
        Dim m As New MSRvtLinkManager With {.FromRevit = fromRevit, .NewFile = newFile}
        If fromRevit Then m.RevitFileName = InDir("tower.rvt") Else m.MSFileName = InDir("tower.msd")
        AddHandler m.SaveLinkInModelFile, Sub(p) reported.Add(p)
        m.Show()
        Return m
    End Function

    ''' <summary>
    ''' Serializes LinkSettings with XmlSerializer, so a test can prepare any link content,
    ''' including old versions and foreign models, without going through the dialog.
    ''' </summary>
    Private Shared Sub WriteLink(file As String, link As LinkSettings)
        Using w As New StreamWriter(file)
            Dim s As New XmlSerializer(GetType(LinkSettings))
            s.Serialize(w, link)
        End Using
    End Sub

    Private Shared Function ReadLink(file As String) As LinkSettings
        Using r As New StreamReader(file)
            Return CType(New XmlSerializer(GetType(LinkSettings)).Deserialize(r), LinkSettings)
        End Using
    End Function

    ''' <summary>
    ''' The dialog's status text lives in its private TextBox1, which tests read through reflection
    ''' to see how a link was judged.
    ''' </summary>
    Private Shared Function Status(m As MSRvtLinkManager) As String
        Return CType(Field(m, "TextBox1"), TextBox).Text
    End Function

    Private Shared Function Enabled(m As MSRvtLinkManager, control As String) As Boolean
        Return CType(Field(m, control), Control).Enabled
    End Function

    <Fact>
    Public Sub NewLinkIsWrittenForThisModelAndReported()
        Using m = Manager(True)
            Dim file = InDir("new.MRLnk")
            ' The save dialog that NewLink_Click opens is answered with this path, so the new link
            ' is written there.
            Answering(m, "NewLink_Click", file)
            Dim link = ReadLink(file)
            Assert.Equal(LinkSettings.CurrentLinkVerNo, link.LinkVerNo)
            Assert.Equal(InDir("tower.rvt"), link.CurRevitFile)
            ' Exactly one report, holding the new link's path.
            Assert.Equal({file}, reported.ToArray())
            Assert.StartsWith("Connected to " & file, Status(m))
            Assert.False(Enabled(m, "NewLink"))
            Assert.True(Enabled(m, "RemoveLink"))
        End Using
        ' A link the dialog made is accepted when it is opened again.
        Using m = Manager(False)
            ' Assigning LinkFileName is enough to load and judge the link; the status changes
            ' without any click.
            m.LinkFileName = InDir("new.MRLnk")
            Assert.StartsWith("Connected to", Status(m))
            Assert.Contains("with Revit model " & InDir("tower.rvt"), Status(m))
        End Using
    End Sub

    <Fact>
    Public Sub ALinkOfAnotherModelIsTakenOverOnlyWhenConfirmed()
        Dim file = InDir("other.MRLnk")
        Dim other As New LinkSettings()
        other.Initialise()
        other.CurMSFile = InDir("other.msd")
        WriteLink(file, other)
        Using m = Manager(False)
            ' Answering No to the confirmation leaves the link file, the Link property and the
            ' reports untouched.
            Dim asked = Answering(m, "ConnectExisting_Click", file, "No")
            Assert.Contains("connected to a different RenleDor model", Assert.Single(asked))
            Assert.Null(m.Link)
            Assert.Empty(reported)
            Assert.Equal(InDir("other.msd"), ReadLink(file).CurMSFile)

            ' Answering Yes rewrites CurMSFile to this dialog's model and reports the path once.
            asked = Answering(m, "ConnectExisting_Click", file, "Yes")
            Assert.Single(asked)
            Assert.Equal(InDir("tower.msd"), ReadLink(file).CurMSFile)
            Assert.Equal({file}, reported.ToArray())
            Assert.StartsWith("Connected to " & file, Status(m))
        End Using
    End Sub

    <Fact>
    Public Sub AFileThatIsNoCurrentLinkIsNeitherTakenOverNorSaved()
        Dim old = InDir("old.MRLnk")
        Dim link As New LinkSettings()
        link.Initialise()
        ' 150100 is lower than CurrentLinkVerNo 150201, so the dialog must treat the file as
        ' coming from an older link manager.
        link.LinkVerNo = 150100
        WriteLink(old, link)
        ' The same valid content under a lower-case .mrlnk extension is refused as invalid rather
        ' than as old.
        Dim lower = InDir("lower.mrlnk")
        WriteLink(lower, link)
        Dim broken = InDir("broken.MRLnk")
        ' Text that is not XML must be refused too, without an exception escaping the handler.
        File.WriteAllText(broken, "not a link")
        Using m = Manager(True)
            Answering(m, "ConnectExisting_Click", old)
            Assert.Contains("from an older version of the link manager", Status(m))
            Assert.Equal("", ReadLink(old).CurRevitFile)
            Answering(m, "ConnectExisting_Click", lower)
            Assert.Equal(lower & " is not a valid link file or is missing", Status(m))
            Assert.Equal("", ReadLink(lower).CurRevitFile)
            Answering(m, "ConnectExisting_Click", broken)
            Assert.Equal(broken & " is not a valid link file or is missing", Status(m))
            Assert.Empty(reported)
            Assert.True(Enabled(m, "NewLink"))
            ' Saving with no link writes nothing.
            Invoke(m, "SaveLink_Click")
            ' Even with no link, SaveLink_Click still reports once, with an empty path.
            Assert.Equal({""}, reported.ToArray())
        End Using
        ' The broken file was closed again.
        File.WriteAllText(broken, "replaced")
    End Sub

    <Fact>
    Public Sub OpeningALinkShowsRevisionsOrRefusesIt()
        Dim file = InDir("rev.MRLnk")
        Dim link As New LinkSettings()
        link.Initialise()
        link.CurRevitFile = InDir("tower.rvt")
        link.CurMSFile = InDir("tower.msd")
        ' MS revision 3 is above the 2 imported to Revit, so from Revit there is something to
        ' import and UpdateModel is enabled; Revit revision 4 equals the 4 imported to MS, so the
        ' MS side has nothing to import.
        link.MSRevNoExported = 3
        link.MSRevNoImportedtoRvt = 2
        link.RvtRevNoExported = 4
        link.RvtRevNoImportedtoMS = 4
        WriteLink(file, link)
        Using m = Manager(True)
            m.LinkFileName = file
            Assert.Contains("DordeNix Rev. No. 3 not yet imported to Revit.", Status(m))
            Assert.Contains("Revit Rev. No. 4 has been imported to MS.", Status(m))
            Assert.True(Enabled(m, "UpdateModel"))
            Assert.True(Enabled(m, "GroupBox2"))
        End Using
        Using m = Manager(False)
            m.LinkFileName = file
            Assert.False(Enabled(m, "UpdateModel"))
        End Using
        ' For a new model the update button turns into creating a model from the link, and Panel1
        ' is disabled.
        Using m = Manager(False, newFile:=True)
            m.LinkFileName = file
            Assert.Equal("Create New Model from Link", CType(Field(m, "UpdateModel"), Button).Text)
            Assert.True(Enabled(m, "UpdateModel"))
            Assert.False(Enabled(m, "Panel1"))
        End Using

        Dim old = InDir("old.MRLnk")
        ' The same link with only the version lowered to 150100 is refused on opening.
        link.LinkVerNo = 150100
        WriteLink(old, link)
        Using m = Manager(True)
            m.LinkFileName = old
            Assert.Contains("from an older version of the link manager", Status(m))
            ' A refused link clears LinkFileName and leaves the dialog ready to make a new link.
            Assert.Equal("", m.LinkFileName)
            Assert.True(Enabled(m, "NewLink"))
            Assert.False(Enabled(m, "RemoveLink"))
            ' A path that does not exist and the lower-case extension of an existing link both
            ' give the same invalid-file status.
            For Each name In {InDir("missing.MRLnk"), InDir("rev.mrlnk")}
                m.LinkFileName = name
                Assert.Equal(name & " is not a valid link file or is missing", Status(m))
                Assert.False(Enabled(m, "GroupBox2"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub RemoveSaveAndSelectionAreWrittenToTheLink()
        Dim file = InDir("sel.MRLnk")
        Dim link As New LinkSettings()
        link.Initialise()
        link.CurRevitFile = InDir("tower.rvt")
        ' One selected id, so choosing RadioButton2 keeps a real selection and SelectedElems is
        ' saved as True.
        link.SelectedIds = {7}
        WriteLink(file, link)
        Using m = Manager(True)
            m.LinkFileName = file
            CType(Field(m, "RadioButton2"), RadioButton).Checked = True
            Assert.True(Enabled(m, "ChooseSel"))
            Invoke(m, "SaveLink_Click")
            Assert.True(ReadLink(file).SelectedElems)
            CType(Field(m, "RadioButton1"), RadioButton).Checked = True
            Invoke(m, "SaveLink_Click")
            Assert.False(ReadLink(file).SelectedElems)

            Invoke(m, "RemoveLink_Click")
            Assert.Equal("", ReadLink(file).CurRevitFile)
            ' Two saves and the removal give three reports, all of this link's path.
            Assert.Equal({file, file, file}, reported.ToArray())
            Assert.Equal("No valid link file found", Status(m))
            Assert.Null(m.Link)
            Assert.True(Enabled(m, "NewLink"))
        End Using
        ' An empty selection means all elements.
        link.SelectedIds = {}
        ' SelectedElems True with an empty SelectedIds array is saved back as False.
        link.SelectedElems = True
        WriteLink(file, link)
        Using m = Manager(True)
            m.LinkFileName = file
            Invoke(m, "SaveLink_Click")
            Assert.False(ReadLink(file).SelectedElems)
        End Using
    End Sub

    <Fact>
    Public Sub SubmitChangesClosesWithItsAction()
        Dim file = InDir("sub.MRLnk")
        Dim link As New LinkSettings()
        link.Initialise()
        WriteLink(file, link)
        Using m = Manager(True)
            m.LinkFileName = file
            ' Before any submit the action is Cancel.
            Assert.Equal(MSRvtLinkManager.Actions.Cancel, m.action)
            CType(Field(m, "SubmitChanges"), Button).PerformClick()
            Assert.Equal(MSRvtLinkManager.Actions.SubmitChanges, m.action)
            ' Submitting hides the dialog as well as recording the action.
            Assert.False(m.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ANewModelIsMadeOnlyFromAnExchangeFileOfThisVersion()
        ' An exchange file as RevitMS writes it.
        Dim good = InDir("model.MSR")
        ' An exchange file written by RevitToMS.writeFile with a single story command is the file
        ' the dialog must accept.
        Dim exporter As New Revit.MS.RevitToMS(1)
        Dim stories As New Revit.MS.MSCmdStory("STORY", "stories", "; s")
        stories.addStory("Ground", 0, True, 1)
        exporter.addCmd(stories)
        exporter.writeFile(good)
        Dim bad = InDir("old.MSR")

        Using m = Manager(True, newFile:=True)
            ' An older version, a version that is not a number, and a header with no version line
            ' each draw one message naming 15.02.01.
            For Each content In {"*VERSION" & vbCrLf & "15.01.00" & vbCrLf, "*VERSION" & vbCrLf & "draft" & vbCrLf, "*VERSION"}
                File.WriteAllText(bad, content)
                Dim said = Answering(m, "ImportExchFileToNewModel_Click", bad)
                Assert.Contains("version is not compatible with version 15.02.01", Assert.Single(said))
            Next
            ' Refused files leave the action at Cancel.
            Assert.Equal(MSRvtLinkManager.Actions.Cancel, m.action)
            ' The accepted file shows no message box, sets the action and keeps the file's path in
            ' StandaloneExchFile.
            Assert.Empty(Answering(m, "ImportExchFileToNewModel_Click", good))
            Assert.Equal(MSRvtLinkManager.Actions.ImportFiletoNewModel, m.action)
            Assert.Equal(good, m.StandaloneExchFile)
        End Using
    End Sub

End Class
