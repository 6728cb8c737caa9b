Namespace Tests
    ''' <summary>
    ''' These children get no command line.
    ''' </summary>
    Public Class StartTests
        <Fact>
        Public Sub StartShowsTheWindowInControlOrderAndMakesTheBosTree()
            If Spawned(Me) Then Return
            Ui.Clean()
            ' A clean start must answer these three messages and lay out the top-level controls in
            ' the order the other tests index into.
            Dim form = Ui.Start()
            Assert.True(Ui.Said("Information about this program"))
            Assert.True(Ui.Said("Information about debugging and other issues"))
            Assert.True(Ui.Said("write once first"))
            Assert.IsType(Of ProgressBar)(form.Controls(0))
            Assert.Equal({"Load PBN", "Make pdf"}, {form.Controls(1).Text, form.Controls(2).Text})
            Assert.IsType(Of Label)(form.Controls(3))
            Assert.Equal({"SelectDealsOnPage", "SelectHeaderTexts", "SelectDeals", "SelectPrintingAttributes", "SelectExtraPrinting"},
                         Enumerable.Range(4, 5).Select(Function(i) form.Controls(i).Name).ToArray)
            ' Exactly three picture boxes in the printing group must show an image.
            Assert.Equal(3, form.Controls(7).Controls.OfType(Of PictureBox).Count(Function(p) p.Image IsNot Nothing))
            Assert.Equal("Do Also Print", form.Controls(8).Text)
            ' The BOS tree and HandprintPBN.exe are expected under the first two characters of the
            ' program folder, the same root Ui builds its paths from.
            For Each folder As String In {"DupSoft", "Events", "Other_programs/aux_files"}
                Assert.True(Directory.Exists(Ui.Program.Substring(0, 2) & "/BOS/" & folder), folder)
            Next
            Assert.True(File.Exists(Ui.Program.Substring(0, 2) & "/BOS/Other_programs/HandprintPBN.exe"))
        End Sub

        <Fact>
        Public Sub IniWrittenByMakePdfIsReadBackAtTheNextStart()
            If Spawned(Me) Then Return
            ' A pdf is made to write the ini. The form is then closed and a new one started in the
            ' same process, which must read that ini back.
            Dim form = MakePdfTests.Loaded(True)
            form.Controls(5).Controls(2).Text = "Bar Club Round"
            form.Controls(5).Controls(5).Text = "Director Anna"
            CType(form.Controls(7).Controls(7), RadioButton).PerformClick()
            CType(form.Controls(7).Controls(10), CheckBox).Checked = True
            MakePdfTests.MakePdf(form)
            form.Close()
            form = Ui.Start()
            ' Rows left unset keep their default example texts.
            Assert.Equal({"Bar Club Round", "eg. Competition Name", "eg. Scoring type", "Director Anna"},
                         Enumerable.Range(2, 4).Select(Function(i) form.Controls(5).Controls(i).Text).ToArray)
            Assert.True(CType(form.Controls(7).Controls(10), CheckBox).Checked)
            Assert.False(CType(form.Controls(7).Controls(11), CheckBox).Checked)
            Assert.True(CType(form.Controls(7).Controls(7), RadioButton).Checked)
        End Sub

        <Fact>
        Public Sub IniInTheProgramFolderIsReadWhenNoOtherIsFound()
            If Spawned(Me) Then Return
            Ui.Clean()
            ' Clean has removed the aux_files ini and no event is loaded, so the ini in the
            ' program folder is read. It is deleted right after start so that later tests never
            ' see it, and a "Perhaps error" message is expected.
            File.WriteAllText(Ui.Program & "PrintPBNdata.ini", "FirstRowLeft = Program Folder Club" & vbCrLf)
            Dim form = Ui.Start()
            File.Delete(Ui.Program & "PrintPBNdata.ini")
            Assert.True(Ui.Said("Perhaps error"))
            Assert.Equal("Program Folder Club", form.Controls(5).Controls(2).Text)
        End Sub
    End Class
End Namespace
