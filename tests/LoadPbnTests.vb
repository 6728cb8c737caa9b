Namespace Tests
    ''' <summary>
    ''' Controls(1) is Load PBN and Controls(2) is Make pdf. In the deals group Controls(6), child 2
    ''' shows the file name and children 5 and 6 show counts.
    ''' </summary>
    Public Class LoadPbnTests
        Shared ReadOnly Data As String = Ui.ClubData

        <Fact>
        Public Sub ChosenFileIsCopiedCleanedCountedAndConvertedToDlm()
            If Spawned(Me) Then Return
            ' Loaded(False) loads the six-deal Club#1.pbn from the pick folder outside the BOS
            ' tree.
            Dim form = MakePdfTests.Loaded(False)
            Dim copy As String = File.ReadAllText(Data & "Club#1.pbn")
            ' The load keeps a _backup copy in the event's DATA folder. It also drops the trailing
            ' spaces that Pbn.Write puts before CRLF.
            Assert.True(File.Exists(Data & "Club#1_backup.pbn"))
            Assert.DoesNotContain(" " & vbCrLf, copy)
            Assert.Equal("Club#1.pbn", form.Controls(6).Controls(2).Text)
            Assert.Equal("6", form.Controls(6).Controls(6).Text)
            Assert.Equal("6", form.Controls(6).Controls(5).Text)
            Assert.True(form.Controls(2).Enabled)
            Dim dlm() As String = File.ReadAllLines(Data & "Club#1.dlm")
            ' The .dlm holds 99 Board lines, not six. The first board's line is compared as a
            ' literal string.
            Assert.Contains("Board 01=ffffffeaaaaaappppppokkkkkk011", dlm)
            Assert.Equal(99, dlm.Count(Function(line) line.StartsWith("Board ")))

            ' The .dlm is marked, then the same file is loaded again. The floadPBN message and the
            ' mark still at the end show that the second load left the .dlm unchanged.
            File.AppendAllText(Data & "Club#1.dlm", "kept")
            Ui.Files.Enqueue(Pbn.Club())
            CType(form.Controls(1), Button).PerformClick()
            Assert.True(Ui.Said("In routine floadPBN of Handprint"))
            Assert.EndsWith("kept", File.ReadAllText(Data & "Club#1.dlm"))
        End Sub

        <Fact>
        Public Sub CancelledDialogLoadsNothing()
            If Spawned(Me) Then Return
            Ui.Clean("Club")
            ' No file is queued, so Ui cancels the dialog. Load PBN stays enabled and Make pdf
            ' stays disabled.
            Dim form = Ui.StartAndLoad()
            Assert.True(Ui.Said("Select the file again"))
            Assert.True(form.Controls(1).Enabled)
            Assert.False(form.Controls(2).Enabled)
        End Sub

        <Fact>
        Public Sub FileWithoutNorthDealIsRefusedAndYesRemovesIt()
            If Spawned(Me) Then Return
            Ui.Clean("Club")
            Dim path As String = Ui.Program & "pick/Club#1.pbn"
            ' Every deal starts with E instead of N.
            Pbn.Write(path, Enumerable.Range(1, 6).Select(Function(i) "E" & Pbn.Shuffled(i).Substring(1)).ToArray)
            Ui.Files.Enqueue(path)
            Dim form = Ui.StartAndLoad()
            ' The default answer, OK, keeps the chosen file and shows no deal count.
            Assert.True(Ui.Said("Please select another PBN"))
            Assert.Equal("", form.Controls(6).Controls(6).Text)
            Assert.True(File.Exists(path))

            ' With Yes, the chosen file must be deleted and the Club event folder gone, with no
            ' general error. The copy from the first load is removed before this load.
            Ui.Replies("Please select another PBN") = DialogResult.Yes
            Ui.Files.Enqueue(path)
            File.Delete(Data & "Club#1.pbn")
            CType(form.Controls(1), Button).PerformClick()
            Assert.False(File.Exists(path))
            Assert.False(Directory.Exists(Ui.Events & "Club"))
            Assert.False(Ui.Said("fLoadPBN general error"))
        End Sub

        <Fact>
        Public Sub MoreThan160DealsAreRefused()
            If Spawned(Me) Then Return
            Ui.Clean("Club")
            Dim path As String = Ui.Program & "pick/Club#1.pbn"
            ' There are 161 deals, one more than the program accepts.
            Pbn.Write(path, Enumerable.Range(1, 161).Select(Function(i) Pbn.Shuffled(i)).ToArray)
            Ui.Files.Enqueue(path)
            Ui.StartAndLoad()
            Assert.True(Ui.Said("Change your PBN"))
            Assert.False(Ui.Said("fLoadPBN general error"))
        End Sub

        <Fact>
        Public Sub EmptyDealOpensTheFileInWordPad()
            If Spawned(Me) Then Return
            Ui.Clean("Club")
            File.Delete(Ui.Program & "WordPad.log")
            Dim path As String = Pbn.Club()
            ' A seventh board with an empty Deal tag is added.
            File.AppendAllText(path, "[Board ""7""]" & vbCrLf & "[Deal """"]" & vbCrLf)
            Ui.Files.Enqueue(path)
            Dim form = Ui.StartAndLoad()
            Assert.True(Ui.Said("Now exiting this PBN load!"))
            Assert.Equal("", form.Controls(6).Controls(6).Text)
            ' WordPad.log is written in the program folder by the editor the program starts. Its
            ' only line must be the chosen path.
            Assert.Equal(path, Ui.WaitFor(Ui.Program & "WordPad.log").Trim)
        End Sub
    End Class
End Namespace
