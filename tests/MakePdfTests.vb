Namespace Tests
    ''' <summary>
    ''' Make pdf is expected to write PrintPBNdata.ini in the event's DATA folder and the same ini
    ''' in aux_files, then start HandprintPBN. HandprintPBN appends what it got to HandprintPBN.log
    ''' beside the ini.
    ''' </summary>
    Public Class MakePdfTests
        Shared ReadOnly Data As String = Ui.ClubData

        ''' <summary>Loads Club#1.pbn, with a .kbl already in the event unless makeable is to be solved.</summary>
        Shared Function Loaded(withKbl As Boolean, ParamArray deals() As String) As Global.FrontHandPrint.FrontHandPrint
            ' Ui.Clean deletes the event folder, so DATA exists again only after the load. That is
            ' why the empty .kbl is written last.
            Ui.Clean("Club")
            Dim path As String = Pbn.Club()
            If deals.Length > 0 Then Pbn.Write(path, deals)
            Ui.Files.Enqueue(path)
            Dim form = Ui.StartAndLoad()
            If withKbl Then File.WriteAllText(Data & "Club#1.kbl", "")
            Return form
        End Function

        Shared Sub MakePdf(form As Global.FrontHandPrint.FrontHandPrint, Optional sizeRow As Integer = 14)
            ' A sizeRow of n clicks child 3 + 4(n - 1), so row 14 clicks child 55. A sizeRow of 0
            ' leaves the size as it was.
            If sizeRow > 0 Then CType(form.Controls(4).Controls(3 + 4 * (sizeRow - 1)), RadioButton).PerformClick()
            CType(form.Controls(2), Button).PerformClick()
        End Sub

        <Fact>
        Public Sub WritesTheIniWithTheChoicesAndStartsHandprintWithIt()
            If Spawned(Me) Then Return
            Dim form = Loaded(True)
            form.Controls(5).Controls(2).Text = "Bridge Club"
            form.Controls(5).Controls(5).Text = "Director Anna"
            ' The choices this radio button and check box make must appear among the ini lines
            ' below, together with the two row texts.
            CType(form.Controls(7).Controls(7), RadioButton).PerformClick()
            CType(form.Controls(7).Controls(10), CheckBox).Checked = True
            MakePdf(form)
            Dim ini() As String = File.ReadAllLines(Data & "PrintPBNdata.ini")
            For Each line As String In {"FirstRowLeft = Bridge Club", "SecondRowRight = Director Anna", "FileNameBody = Club#1",
                                        "DealsGenerated = 6", "FirstDealToPrint = 1", "LastDealToPrint = 6", "LandscapeMode = Yes",
                                        "UserSettings = 24L", "MaxPerPage = 24", "PrintHPpoints = Yes", "PrintStatistics = No",
                                        "PrintLogo = Yes", "SuitSymbol = optColor1", "BoldCardHead = 1"}
                Assert.Contains(line, ini)
            Next
            ' JPGfile must end in a backslash path, even under Mono.
            Assert.Contains(ini, Function(line) line.StartsWith("JPGfile = ") AndAlso line.EndsWith("\DATA\Club#1.jpg"))
            ' The aux_files ini must match the event's ini line for line.
            Assert.Equal(ini, File.ReadAllLines(Ui.Aux & "PrintPBNdata.ini"))
            ' WaitFor allows 10 s for the started program's log. The log must hold the ini path
            ' and the deal range and confirm that the .kbl exists.
            Dim started As String = Ui.WaitFor(Data & "HandprintPBN.log")
            Assert.Contains("\BOS\Events\Club\DATA\PrintPBNdata.ini", started)
            Assert.Contains("Deals = 1 to 6", started)
            Assert.Contains("Club#1.kbl exists: True", started)
        End Sub

        <Fact>
        Public Sub WrongDealRangeStopsBeforeTheIni()
            If Spawned(Me) Then Return
            Dim form = Loaded(True)
            ' Choosing 6 in combo 4 of the deals group must make the range invalid. No ini may
            ' then be written and nothing started, so WaitFor gives "" after 10 s.
            CType(form.Controls(6).Controls(4), ComboBox).SelectedItem = "6"
            MakePdf(form, 0)
            Assert.True(Ui.Said("Change values"))
            Assert.False(File.Exists(Data & "PrintPBNdata.ini"))
            Assert.Equal("", Ui.WaitFor(Data & "HandprintPBN.log"))
        End Sub

        <Fact>
        Public Sub UncheckedLogoWritesNoJpgFile()
            If Spawned(Me) Then Return
            Dim form = Loaded(True)
            ' Unchecking the logo must give an empty quoted JPGfile and PrintLogo = No.
            Ui.Click(CType(form.Controls(8).Controls(6), CheckBox))
            MakePdf(form)
            Dim ini() As String = File.ReadAllLines(Data & "PrintPBNdata.ini")
            Assert.Contains("JPGfile = """"", ini)
            Assert.Contains("PrintLogo = No", ini)
        End Sub

        <Fact>
        Public Sub MakeableIsSolvedDoubleDummyIntoTheKbl()
            If Spawned(Me) Then Return
            Ui.Replies("Makeable is needed for Optimum contracts") = DialogResult.Yes
            ' The file holds two boards only: the first gives each hand a single suit and the
            ' second is a random deal.
            Dim form = Loaded(False, Pbn.OneSuitEach, Pbn.Shuffled(7))
            MakePdf(form)
            Dim kbl() As String = File.ReadAllLines(Data & "Club#1.kbl")
            Assert.Equal(160, kbl.Length)
            ' These are the trick fields of a line: five groups of four, each group following a
            ' field the test leaves unchecked.
            Dim slots() As Integer = {7, 8, 9, 10, 12, 13, 14, 15, 17, 18, 19, 20, 22, 23, 24, 25, 27, 28, 29, 30}
            Dim first() As String = kbl(0).Split(vbTab(0))
            Assert.Equal("1", first(0))
            ' For the one-suit deal, the solver's numbers must read 13, 13, 0, 0 in the fourth
            ' group and all 0 in the first group.
            Assert.Equal({"13", "13", "0", "0"}, {first(12), first(13), first(14), first(15)})
            Assert.Equal({"0", "0", "0", "0"}, {first(7), first(8), first(9), first(10)})
            Dim second() As String = kbl(1).Split(vbTab(0))
            ' For the random deal, every trick field must be digits only.
            Assert.All(slots, Sub(i) Assert.Matches("^\d+$", second(i)))
            ' The 158 lines for boards not in the file hold a question mark, and the last line is
            ' board 160.
            Assert.All(kbl.Skip(2), Sub(line) Assert.Contains("?", line))
            Assert.StartsWith("160" & vbTab, kbl(159))
        End Sub

        <Fact>
        Public Sub DealTheSolverCannotReadStopsWithoutKbl()
            If Spawned(Me) Then Return
            Ui.Replies("Makeable is needed for Optimum contracts") = DialogResult.Yes
            ' The second deal gives North all 52 cards and the other hands dashes. The progress
            ' bar must end hidden and no .kbl may be written.
            Dim form = Loaded(False, Pbn.OneSuitEach, "N:AKQJT98765432... - - -")
            MakePdf(form)
            Assert.False(form.Controls(0).Visible)
            Assert.False(File.Exists(Data & "Club#1.kbl"))
        End Sub
    End Class
End Namespace
