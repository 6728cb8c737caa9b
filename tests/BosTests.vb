Namespace Tests
    ''' <summary>
    ''' Each test body runs in a child process whose command line is Start or a variant, as BOS
    ''' would give it. The Club event under /D/BOS/Events is rebuilt for every test.
    ''' </summary>
    Public Class BosTests
        Const Start As String = "Event=Club Session=1 BOS=/D/BOS/Events"
        Const Data As String = "/D/BOS/Events/Club/data/"

        ''' <summary>
        ''' Clean deletes the whole Club event, not only what Ui.Clean removes, then makes an empty
        ''' data folder, so each test starts from only the files it writes.
        ''' </summary>
        Shared Sub Clean()
            Ui.Clean()
            If Directory.Exists("/D/BOS/Events/Club") Then Directory.Delete("/D/BOS/Events/Club", True)
            Directory.CreateDirectory(Data)
        End Sub

        <Fact>
        Public Sub BosStartLoadsTheEventAfterMovingItsPbnIntoData()
            ' In the test run, Spawned reruns this method in a child with Start as its command
            ' line and returns True. Only the child goes on to the body.
            If Spawned(Me, Start) Then Return
            Clean()
            Pbn.Write(Data & "Club#1.pbn", Pbn.Shuffled(1), Pbn.Shuffled(2))
            File.WriteAllText(Data & "Club#1.htm", "<html></html>")
            ' Other.pbn sits in the event folder, outside data. Afterwards it must be gone, and
            ' the count shown must be 6, the deal count of Other.pbn rather than Club#1.pbn's 2.
            Pbn.Write("/D/BOS/Events/Club/Other.pbn", Enumerable.Range(1, 6).Select(AddressOf Pbn.Shuffled).ToArray)
            Dim form = Ui.Start()
            ' The information message must end with the full command line, which shows the
            ' arguments reached the program.
            Assert.Contains(Ui.Seen, Function(s) s.StartsWith("Information about this program") AndAlso s.EndsWith(Start))
            Assert.False(form.Controls(1).Visible)
            Assert.True(form.Controls(2).Enabled)
            Assert.Equal("6", form.Controls(6).Controls(6).Text)
            Assert.False(File.Exists("/D/BOS/Events/Club/Other.pbn"))
            Assert.True(File.Exists(Data & "Club#1.dlm"))
        End Sub

        <Fact>
        Public Sub NewEventSolvesItsOwnMakeableWhenTheLastIniNamesAnother()
            If Spawned(Me, Start) Then Return
            Clean()
            Pbn.Write(Data & "Club#1.pbn", Pbn.Shuffled(1), Pbn.Shuffled(2))
            Directory.CreateDirectory("/D/BOS/Events/Old/data")
            File.WriteAllText("/D/BOS/Events/Old/data/Old#1.kbl", "")
            Directory.CreateDirectory(Ui.Aux)
            ' The aux_files ini names another event's .kbl as MakeableFile. The asserts expect a
            ' new 160-line Club#1.kbl and an event ini that names it instead.
            File.WriteAllText(Ui.Aux & "PrintPBNdata.ini", "MakeableFile = /D/BOS/Events/Old/data/Old#1.kbl" & vbCrLf)
            ' Answering Yes to this caption lets the makeable step run.
            Ui.Replies("Makeable is needed for Optimum contracts") = DialogResult.Yes
            MakePdfTests.MakePdf(Ui.Start())
            Assert.Equal(160, File.ReadAllLines(Data & "Club#1.kbl").Length)
            Assert.Contains(File.ReadAllLines(Data & "PrintPBNdata.ini"), Function(line) line.StartsWith("MakeableFile = ") AndAlso line.EndsWith("Club#1.kbl"))
        End Sub

        <Fact>
        Public Sub MissingSessionIsReportedAndNothingLoads()
            ' Without a Session argument, the expected result is an "Error exiting" message and no
            ' .dlm.
            If Spawned(Me, "Event=Club BOS=/D/BOS/Events") Then Return
            Clean()
            Pbn.Write(Data & "Club#1.pbn", Pbn.Shuffled(1), Pbn.Shuffled(2))
            Ui.Start()
            Assert.True(Ui.Said("Error exiting"))
            Assert.False(File.Exists(Data & "Club#1.dlm"))
        End Sub

        <Fact>
        Public Sub NoPbnForTheEventClosesTheWindow()
            If Spawned(Me, Start) Then Return
            Clean()
            Dim form = Ui.Start()
            ' Pending messages are processed so that the window's closing has taken effect before
            ' Visible is read.
            Application.DoEvents()
            Assert.True(Ui.Said("Exiting"))
            Assert.False(form.Visible)
        End Sub

        <Fact>
        Public Sub TwoPbnFilesInDataAreBothKept()
            If Spawned(Me, Start) Then Return
            Clean()
            Pbn.Write(Data & "Club#1.pbn", Pbn.Shuffled(1), Pbn.Shuffled(2))
            Pbn.Write(Data & "Extra.pbn", Pbn.Shuffled(3))
            Ui.Start()
            ' With two PBN files in data, the program must give this message and delete neither
            ' file.
            Assert.Contains(Ui.Seen, Function(s) s.StartsWith("exiting: there are several PBNfiles"))
            Assert.True(File.Exists(Data & "Club#1.pbn"))
            Assert.True(File.Exists(Data & "Extra.pbn"))
        End Sub
    End Class
End Namespace
