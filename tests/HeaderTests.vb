Imports System.Globalization
Imports System.Threading

Namespace Tests
    ''' <summary>
    ''' Header tests work in group Controls(5). Children 2 to 5 hold the four row texts, with 4 as
    ''' upper right and 5 as lower right, 6 is the event-name button, 7 the date button and 9 its
    ''' picker.
    ''' </summary>
    Public Class HeaderTests
        <Fact>
        Public Sub EventNameNeedsALoadedPbnThenGoesToTheUpperRightRow()
            If Spawned(Me) Then Return
            Ui.Clean("Club")
            Dim form = Ui.Start()
            Dim upperRight As String = form.Controls(5).Controls(4).Text
            ' The event-name button stays disabled until a PBN is loaded.
            Assert.False(form.Controls(5).Controls(6).Enabled)
            Ui.Files.Enqueue(Pbn.Club())
            CType(form.Controls(1), Button).PerformClick()
            ' After Club#1.pbn is loaded, the button appends a space and the event name to the
            ' upper right row.
            CType(form.Controls(5).Controls(6), Button).PerformClick()
            Assert.Equal(upperRight & " Club", form.Controls(5).Controls(4).Text)
        End Sub

        ''' <summary>Picks 5 March 2026 in the date picker while subAddDate waits for it.</summary>
        Shared Function AddDate(culture As String) As String()
            ' The culture is set before the form is built, so the date the program writes follows
            ' it.
            Thread.CurrentThread.CurrentCulture = New CultureInfo(culture)
            Ui.Clean()
            Dim form = Ui.Start()
            Dim picker = CType(form.Controls(5).Controls(9), DateTimePicker)
            ' OnTick runs on every 100 ms tick of Ui's timer. It waits until the picker is
            ' visible, then clears itself so the date is set only once.
            Ui.OnTick = Sub()
                            If Not picker.Visible Then Return
                            Ui.OnTick = Nothing
                            picker.Value = New Date(2026, 3, 5)
                        End Sub
            CType(form.Controls(5).Controls(7), Button).PerformClick()
            ' Once the date has been taken, the picker must be hidden again.
            Assert.False(picker.Visible)
            Return Enumerable.Range(2, 4).Select(Function(i) form.Controls(5).Controls(i).Text).ToArray
        End Function

        <Fact>
        Public Sub DottedCultureDateGoesToLowerRightRowWithWeekdayInUpperRight()
            If Spawned(Me) Then Return
            ' The fi-FI short date uses dots. Such a date is expected as yyyy-MM-dd on the lower
            ' right row, with the weekday name, Thursday in Finnish, replacing upper right.
            Assert.Equal({"eg. Your Club Name", "eg. Competition Name", "Torstai", "eg. Director name 2026-03-05"}, AddDate("fi-FI"))
        End Sub

        <Fact>
        Public Sub OtherCultureDateIsAppendedAsItsShortForm()
            If Spawned(Me) Then Return
            ' With the invariant culture, the short date 03/05/2026 is appended after a space to
            ' the lower right row, and upper right keeps its default.
            Assert.Equal({"eg. Your Club Name", "eg. Competition Name", "eg. Scoring type", "eg. Director name 03/05/2026"}, AddDate(""))
        End Sub
    End Class
End Namespace
