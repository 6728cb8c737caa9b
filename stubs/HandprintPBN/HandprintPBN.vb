' Plain stand-in for the print program HandprintPBN.exe, which is not to be had. It makes no
' PDF: it reads the PrintPBNdata.ini it is given and appends to HandprintPBN.log beside that
' ini what it was asked to print.
Imports System.IO

Module HandprintPBN
    Function Main(args() As String) As Integer
        Dim ini As String = String.Join(" ", args).Trim(""""c)
        Dim values As New Dictionary(Of String, String)
        For Each line As String In File.ReadAllLines(ini)
            Dim eq As Integer = line.IndexOf("="c)
            If eq > 0 Then values(line.Substring(0, eq).Trim) = line.Substring(eq + 1).Trim
        Next
        Dim value = Function(key As String) If(values.ContainsKey(key), values(key), "")
        Dim folder As String = ini.Substring(0, Math.Max(ini.LastIndexOf("\"c), ini.LastIndexOf("/"c)) + 1)
        File.AppendAllText(folder & "HandprintPBN.log",
            "Ini = " & ini & Environment.NewLine &
            "FileNameBody = " & value("FileNameBody") & Environment.NewLine &
            "Deals = " & value("FirstDealToPrint") & " to " & value("LastDealToPrint") & Environment.NewLine &
            "UserSettings = " & value("UserSettings") & Environment.NewLine &
            "SuitSymbol = " & value("SuitSymbol") & Environment.NewLine &
            "MakeableFile = " & value("MakeableFile") & " exists: " & File.Exists(value("MakeableFile")) & Environment.NewLine)
        Return 0
    End Function
End Module
