''' <summary>
''' The calculator of the price boxes: the user types a number or an arithmetic
''' expression such as 12*3+1.5 and accepts with OK or Enter. The result goes to CalculatorResult and the form
''' closes, so the opener's Activated handler puts it into the box that CalculatorTarget names. Done closes
''' it without a result.
''' </summary>
Public Class SmartCalculate
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox1 As New System.Windows.Forms.TextBox
    Friend WithEvents MainMenu1 As New System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As New System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As New System.Windows.Forms.MenuItem

    Public Sub New()
        MyBase.New()
        TextBox1.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        TextBox1.Location = New System.Drawing.Point(0, 0)
        TextBox1.Size = New System.Drawing.Size(240, 22)
        MenuItem1.Text = Translate("Done", LanguageMark)
        MenuItem2.Text = Translate("OK", LanguageMark)
        MainMenu1.MenuItems.Add(MenuItem1)
        MainMenu1.MenuItems.Add(MenuItem2)
        Controls.Add(TextBox1)
        ClientSize = New System.Drawing.Size(240, 268)
        Menu = MainMenu1
        Text = Translate("Calculator", LanguageMark)
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' DataTable.Compute works the expression out; text that is no expression is refused.
        Try
            CalculatorResult = CDbl(New DataTable().Compute(TextBox1.Text, ""))
            Close()
        Catch ex As Exception
            MsgBox(Translate("Only numeric character", LanguageMark), 0, MessageTitle)
        End Try
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Enter Then MenuItem2_Click(sender, e)
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Close()
    End Sub
End Class
