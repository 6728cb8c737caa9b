' Plain stand-in for the editor WordPad.exe that FrontHandPrint opens on a bad PBN file. It
' edits nothing: it prints the file it was asked to open and appends it to WordPad.log in its
' own folder.
Imports System.IO

Module WordPad
    Sub Main(args() As String)
        Dim file As String = String.Join(" ", args)
        Console.WriteLine("WordPad stand-in asked to open: " & file)
        System.IO.File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WordPad.log"), file & Environment.NewLine)
    End Sub
End Module
