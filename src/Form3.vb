''' <summary>
''' Sistema > Licencia: the licence state (Licencia.MostrarLicencia) and its validation
''' (InsertarReg).
''' </summary>
Public Class Form3
    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MostrarEstado()
    End Sub

    Sub MostrarEstado()
        ' MostrarLicencia asks the licence service each time, so loading the form waits on it.
        Dim Estado As Consulta_CNX_APP = MostrarLicencia()
        Label8.Text = Estado.LicenciaGuardada
        Label9.Text = Fecha(Estado.FechaIni)
        Label10.Text = Fecha(Estado.FechaExp)
        Label11.Text = Estado.TipoLic
        Label12.Text = Fecha(Estado.FechaUltV)
        Label13.Text = Estado.FechaExpLicSaint
        Label14.Text = Estado.DiasLicApp
    End Sub

    ' A date that was never read shows blank.
    Private Function Fecha(ByVal Valor As Date) As String
        Return If(Valor = Date.MinValue, "", Format(Valor, "dd/MM/yyyy"))
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' InsertarReg and MostrarEstado each call the service, so one click makes two requests and
        ' the screen shows the second answer.
        InsertarReg()
        MostrarEstado()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
