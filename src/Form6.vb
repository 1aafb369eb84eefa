''' <summary>
''' Shown after a conversion run when "shut down when done" is checked. It counts down one minute
''' and then shuts the machine down, or restarts it when the owner's RadioButton2 is checked.
''' Cancel closes it and nothing happens.
''' </summary>
Public Class Form6
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents Timer1 As Timer

    ''' <summary>
    ''' Seconds left before the shut-down
    ''' </summary>
    Private Count As Integer = 60

    Public Sub New()
        Label1 = New Label With {.Name = "Label1", .Location = New Point(12, 15), .Size = New Size(330, 40)}
        Button1 = New Button With {.Name = "Button1", .Text = "Cancel", .Location = New Point(136, 65), .Size = New Size(90, 28), .DialogResult = DialogResult.Cancel}
        Timer1 = New Timer With {.Interval = 1000}
        Name = "Form6"
        Text = "TorsaLia"
        ClientSize = New Size(354, 105)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        CancelButton = Button1
        Controls.AddRange(New Control() {Label1, Button1})
    End Sub

    Private Sub Form6_Load(sender As Object, e As EventArgs) Handles Me.Load
        Show_Count()
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Count -= 1
        Show_Count()
        If Count > 0 Then Exit Sub

        Timer1.Stop()
        Process.Start(New ProcessStartInfo("shutdown", If(Restart(), "/r /t 0", "/s /t 0")) With {.UseShellExecute = False, .CreateNoWindow = True})
        Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Timer1.Stop()
        Close()
    End Sub

    Private Sub Show_Count()
        Label1.Text = If(Restart(), "The computer restarts in ", "The computer shuts down in ") & Count & " seconds."
    End Sub

    Private Function Restart() As Boolean
        Dim Owner_Form As Form1 = TryCast(Owner, Form1)
        Return Owner_Form IsNot Nothing AndAlso Owner_Form.RadioButton2.Checked
    End Function

End Class
