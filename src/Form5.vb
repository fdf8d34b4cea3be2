''' <summary>
''' Configuración > Email: the settings Email_Installer sends with. The password is kept through
''' Encriptar.
''' </summary>
Public Class Form5
    Private Sub Form5_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBox1.Text = My.Settings.EmailServidor
        ' A port of 0 or less shows blank, and Email_Installer counts it as missing.
        TextBox2.Text = If(My.Settings.EmailPuerto > 0, My.Settings.EmailPuerto.ToString, "")
        TextBox3.Text = My.Settings.EmailUsuario
        ' Desencriptar expects Base64 that starts with a 16-byte IV, so an empty setting is shown
        ' blank.
        TextBox4.Text = If(My.Settings.EmailClave = "", "", Desencriptar(My.Settings.EmailClave))
        CheckBox1.Checked = My.Settings.EmailSSL
        TextBox5.Text = My.Settings.EmailRemitente
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        My.Settings.EmailServidor = Trim(TextBox1.Text)
        ' Val reads leading digits: "587x" gives 587 and a blank box gives 0.
        My.Settings.EmailPuerto = Val(TextBox2.Text)
        My.Settings.EmailUsuario = Trim(TextBox3.Text)
        ' A blank password is encrypted too, and Aes.Create draws a new IV each time, so the
        ' stored text changes on every save.
        My.Settings.EmailClave = Encriptar(TextBox4.Text)
        My.Settings.EmailSSL = CheckBox1.Checked
        My.Settings.EmailRemitente = Trim(TextBox5.Text)
        My.Settings.Save()
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
