Imports System.Reflection

Namespace Tests
    ''' <summary>
    ''' Plays the user in a child process: starts the program's main form and, from a timer,
    ''' answers its message boxes, file dialogs and logo window as Mono shows them.
    ''' </summary>
    Public Class Ui
        Public Shared ReadOnly Seen As New List(Of String)
        Public Shared ReadOnly Replies As New Dictionary(Of String, DialogResult)
        Public Shared ReadOnly Files As New Queue(Of String)
        Public Shared OnTick As Action
        Public Shared JpgShown As Image
        Public Shared ReadOnly Program As String = AppDomain.CurrentDomain.BaseDirectory
        Public Shared ReadOnly Events As String = Program.Substring(0, 2) & "/BOS/Events/"
        Public Shared ReadOnly Aux As String = Program.Substring(0, 2) & "/BOS/Other_programs/aux_files/"
        Public Shared ReadOnly ClubData As String = Events & "Club/DATA/"
        Shared ReadOnly Handled As New HashSet(Of Form)
        Shared WithEvents Clock As Timer

        ''' <summary>Removes what earlier runs left: the given events and the shared logo and inis.</summary>
        Public Shared Sub Clean(ParamArray eventNames() As String)
            For Each name As String In eventNames
                If Directory.Exists(Events & name) Then Directory.Delete(Events & name, True)
            Next
            File.Delete(Aux & "PrintPBNdata.ini")
            File.Delete(Aux & "myLogo.jpg")
            File.Delete(Program & "PrintPBNdata.ini")
        End Sub

        Public Shared Function Start() As Global.FrontHandPrint.FrontHandPrint
            Clock = New Timer With {.Interval = 100}
            Clock.Start()
            Dim form As New Global.FrontHandPrint.FrontHandPrint
            form.Show()
            Return form
        End Function

        ''' <summary>Starts the program and presses Load PBN; the dialog takes the queued file.</summary>
        Public Shared Function StartAndLoad() As Global.FrontHandPrint.FrontHandPrint
            Dim form = Start()
            CType(form.Controls(1), Button).PerformClick()
            Return form
        End Function

        ''' <summary>The text of a file that a started program writes, or "" when it has not come within 10 s.</summary>
        Public Shared Function WaitFor(path As String) As String
            For i As Integer = 1 To 100
                If File.Exists(path) Then Return File.ReadAllText(path)
                Threading.Thread.Sleep(100)
            Next
            Return ""
        End Function

        ''' <summary>True when a message box with this caption has been answered.</summary>
        Public Shared Function Said(caption As String) As Boolean
            Return Seen.Any(Function(s) s.StartsWith(caption & ": "))
        End Function

        Shared Sub Clock_Tick(sender As Object, e As EventArgs) Handles Clock.Tick
            Handled.RemoveWhere(Function(form) Not form.Visible)
            For Each form As Form In Application.OpenForms.Cast(Of Form).ToList
                If Not Handled.Add(form) Then Continue For
                Select Case form.GetType.Name
                    Case "MessageBoxForm"
                        Seen.Add(form.Text & ": " & CStr(Field(form, "msgbox_text")))
                        form.DialogResult = If(Replies.ContainsKey(form.Text), Replies(form.Text), DialogResult.OK)
                    Case "DialogForm"
                        Dim dialog As Object = Field(form, "owner")
                        If Files.Count = 0 Then
                            CType(Field(dialog, "cancelButton"), Button).PerformClick()
                        Else
                            CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = Files.Dequeue
                            CType(Field(dialog, "openSaveButton"), Button).PerformClick()
                        End If
                    Case "frmShowJPG"
                        JpgShown = CType(form.Controls("picJPG"), PictureBox).Image
                        form.Close()
                    Case Else
                        Handled.Remove(form)
                End Select
            Next
            If OnTick IsNot Nothing Then OnTick()
        End Sub

        ''' <summary>Clicks a check box as a user does: it toggles and raises Click.</summary>
        Public Shared Sub Click(box As CheckBox)
            GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {EventArgs.Empty})
        End Sub

        Shared Function Field(o As Object, name As String) As Object
            Dim t As Type = o.GetType
            Do Until t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance) IsNot Nothing
                t = t.BaseType
            Loop
            Return t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
        End Function
    End Class
End Namespace
