''' <summary>
''' The question of Form1's Button3 (send receipts) and Button4 (delete tasks): shows the question
''' left in BotonPres and answers there with "Seleccion" or "Todo". Closed otherwise, BotonPres
''' keeps the question and the caller does nothing.
''' </summary>
Public Class Form4
    Private Sub Form4_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label1.Text = BotonPres
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        BotonPres = "Seleccion"
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        BotonPres = "Todo"
        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.Close()
    End Sub
End Class
