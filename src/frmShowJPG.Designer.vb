<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShowJPG
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.picJPG = New System.Windows.Forms.PictureBox()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.picJPG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picJPG
        '
        Me.picJPG.Location = New System.Drawing.Point(12, 12)
        Me.picJPG.Name = "picJPG"
        Me.picJPG.Size = New System.Drawing.Size(360, 240)
        Me.picJPG.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(272, 262)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 30)
        Me.btnClose.Text = "Close"
        '
        'frmShowJPG
        '
        Me.ClientSize = New System.Drawing.Size(384, 304)
        Me.Controls.Add(Me.picJPG)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "frmShowJPG"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "JPG logo of the event"
        CType(Me.picJPG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picJPG As PictureBox
    Friend WithEvents btnClose As Button
End Class
