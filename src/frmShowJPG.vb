Imports System.IO

''' <summary>
''' Shows the event's JPG logo beside the main form. fShowDefaultJPG waits until this form has
''' closed and cleared bFrmJPGisOpen.
''' </summary>
Public Class frmShowJPG
    Private Sub frmShowJPG_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Location = New Point(iMainLeft, iMainTop)
        sSelectedJPGfile = sJPGdriveFolderFileInEvent
        ' Read through a stream, which takes the program's backslash paths on Mono too.
        picJPG.Image = New Bitmap(New MemoryStream(File.ReadAllBytes(sSelectedJPGfile)))
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    Private Sub frmShowJPG_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        bFrmJPGisOpen = False
    End Sub
End Class
