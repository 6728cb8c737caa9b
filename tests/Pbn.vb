Namespace Tests
    ''' <summary>PBN files for the tests, written with CRLF line ends and some trailing spaces.</summary>
    Public Module Pbn
        ''' <summary>North holds all spades, East all hearts, South all diamonds, West all clubs.</summary>
        Public Const OneSuitEach As String = "N:AKQJT98765432... .AKQJT98765432.. ..AKQJT98765432. ...AKQJT98765432"

        ''' <summary>A full random deal, hands N, E, S, W.</summary>
        Public Function Shuffled(seed As Integer) As String
            Dim random As New Random(seed)
            Dim place() As Integer = Enumerable.Range(0, 52).OrderBy(Function(i) random.Next).ToArray
            Dim hands = Enumerable.Range(0, 4).Select(Function(h) String.Join(".", Enumerable.Range(0, 4).Select(
                Function(s) New String(Enumerable.Range(0, 13).Where(Function(r) place(13 * s + r) \ 13 = h).Select(Function(r) "AKQJT98765432"(r)).ToArray))))
            Return "N:" & String.Join(" ", hands)
        End Function

        Public Sub Write(path As String, ParamArray deals() As String)
            Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
            Dim text As String = ""
            For i As Integer = 0 To deals.Length - 1
                text &= "[Event ""Club""]   " & vbCrLf & "[Board """ & (i + 1) & """]" & vbCrLf & "[Deal """ & deals(i) & """]  " & vbCrLf & vbCrLf
            Next
            File.WriteAllText(path, text)
        End Sub

        ''' <summary>Writes Club#1.pbn with six deals into a folder outside the BOS tree.</summary>
        Public Function Club(Optional first As String = "N:.AKQJT98765432.. AKQJT98765432... ...AKQJT98765432 ..AKQJT98765432.") As String
            Dim path As String = Ui.Program & "pick/Club#1.pbn"
            Write(path, first, Shuffled(2), Shuffled(3), Shuffled(4), Shuffled(5), Shuffled(6))
            Return path
        End Function
    End Module
End Namespace
