Namespace Tests
    ''' <summary>
    ''' Controls(5).Controls(8) is the JPG button and Controls(8).Controls(6) is the logo check box.
    ''' </summary>
    Public Class LogoTests
        Shared ReadOnly Data As String = Ui.ClubData

        ''' <summary>
        ''' This writes a 40 by 20 JPEG and overwrites it on each call. The tests compare bytes from
        ''' separate calls, so they rely on each save giving the same bytes.
        ''' </summary>
        Shared Function Jpg() As String
            Dim path As String = Ui.Program & "pick/logo.jpg"
            Using picture As New Bitmap(40, 20)
                picture.Save(path, Imaging.ImageFormat.Jpeg)
            End Using
            Return path
        End Function

        <Fact>
        Public Sub JpgButtonCopiesTheChosenFileToTheEventAndAsMyLogo()
            If Spawned(Me) Then Return
            Dim form = MakePdfTests.Loaded(False)
            ' With a file queued for the dialog, the button must copy it to the event as
            ' Club#1.jpg and to aux_files as myLogo.jpg.
            Ui.Files.Enqueue(Jpg())
            CType(form.Controls(5).Controls(8), Button).PerformClick()
            Assert.Equal(File.ReadAllBytes(Jpg()), File.ReadAllBytes(Data & "Club#1.jpg"))
            Assert.Equal(File.ReadAllBytes(Jpg()), File.ReadAllBytes(Ui.Aux & "myLogo.jpg"))
            Assert.StartsWith("Selected: ", form.Controls(5).Controls(8).Text)
        End Sub

        <Fact>
        Public Sub JpgButtonShowsMyLogoInFrmShowJPG()
            If Spawned(Me) Then Return
            Dim form = MakePdfTests.Loaded(False)
            ' With myLogo.jpg present and nothing queued, the button copies it to the event and
            ' shows it in frmShowJPG. Ui keeps that window's image and then closes it.
            File.Copy(Jpg(), Ui.Aux & "myLogo.jpg")
            CType(form.Controls(5).Controls(8), Button).PerformClick()
            Assert.Equal(New Size(40, 20), Ui.JpgShown.Size)
            Assert.Equal(File.ReadAllBytes(Jpg()), File.ReadAllBytes(Data & "Club#1.jpg"))
            ' Either slash is accepted, but DATA must be upper case in the text the button shows.
            Assert.Matches("^Now the JPG file is: .*[\\/]DATA[\\/]Club#1\.jpg$", form.Controls(5).Controls(8).Text)
        End Sub

        <Fact>
        Public Sub LogoCheckBoxHidesAndShowsTheJpgButton()
            If Spawned(Me) Then Return
            Dim form = MakePdfTests.Loaded(False)
            Dim logo = CType(form.Controls(8).Controls(6), CheckBox)
            ' Ui.Click raises Click as a user would. Each click must flip the JPG button's
            ' visibility.
            Ui.Click(logo)
            Assert.False(form.Controls(5).Controls(8).Visible)
            Ui.Click(logo)
            Assert.True(form.Controls(5).Controls(8).Visible)
        End Sub
    End Class
End Namespace
