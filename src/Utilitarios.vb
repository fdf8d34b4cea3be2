Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Shared helpers: the amount in words of the receipt, the encoding of the connection-profiles
''' file, this workstation's address, the start-up folders, the answer of the dialogs and the
''' payroll server's date.
''' </summary>
Module Utilitarios
    ''' <summary>
    ''' The answer a dialog leaves for its caller (Form2: "Guardar"; Form4: "Seleccion" or "Todo").
    ''' </summary>
    Public BotonPres As String = ""
    Public FechaSaint As Date = Now

    Private ReadOnly Unidades() As String = {"", "UNO", "DOS", "TRES", "CUATRO", "CINCO", "SEIS", "SIETE", "OCHO", "NUEVE",
        "DIEZ", "ONCE", "DOCE", "TRECE", "CATORCE", "QUINCE", "DIECISEIS", "DIECISIETE", "DIECIOCHO", "DIECINUEVE",
        "VEINTE", "VEINTIUNO", "VEINTIDOS", "VEINTITRES", "VEINTICUATRO", "VEINTICINCO", "VEINTISEIS", "VEINTISIETE", "VEINTIOCHO", "VEINTINUEVE"}
    Private ReadOnly Decenas() As String = {"", "", "", "TREINTA", "CUARENTA", "CINCUENTA", "SESENTA", "SETENTA", "OCHENTA", "NOVENTA"}
    Private ReadOnly Centenas() As String = {"", "CIENTO", "DOSCIENTOS", "TRESCIENTOS", "CUATROCIENTOS", "QUINIENTOS", "SEISCIENTOS", "SETECIENTOS", "OCHOCIENTOS", "NOVECIENTOS"}
    ' The key of the profiles file; the same on every workstation so a copied file still reads.
    Private ReadOnly Clave() As Byte = SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes("Recibos|ConexAppNom"))

    ''' <summary>
    ''' Numero uses "." as decimal separator, e.g. "1234.5" gives
    ''' "MIL DOSCIENTOS TREINTA Y CUATRO CON 50/100".
    ''' </summary>
    Public Function NumLetras(ByVal Numero As String) As String
        Dim Valor As Decimal = Math.Round(Decimal.Parse(Numero, Globalization.CultureInfo.InvariantCulture), 2)
        Dim Entero As Decimal = Math.Truncate(Math.Abs(Valor))
        Dim Centimos As Integer = (Math.Abs(Valor) - Entero) * 100
        Return If(Valor < 0, "MENOS ", "") & Letras(Entero) & " CON " & Centimos.ToString("00") & "/100"
    End Function

    Private Function Letras(ByVal Numero As Decimal) As String
        If Numero = 0 Then Return "CERO"
        Dim Texto As String = ""
        If Numero >= 1000000 Then
            Dim Millones As Decimal = Math.Truncate(Numero / 1000000)
            Texto = If(Millones = 1, "UN MILLON", Apocope(Letras(Millones)) & " MILLONES") & " "
            Numero = Numero Mod 1000000
        End If
        If Numero >= 1000 Then
            Dim Miles As Decimal = Math.Truncate(Numero / 1000)
            Texto &= If(Miles = 1, "MIL", Apocope(Letras(Miles)) & " MIL") & " "
            Numero = Numero Mod 1000
        End If
        Return (Texto & Cientos(Numero)).Trim
    End Function

    ' 0 to 999; 0 gives "".
    Private Function Cientos(ByVal Numero As Integer) As String
        If Numero = 100 Then Return "CIEN"
        Dim Texto As String = Centenas(Numero \ 100)
        Numero = Numero Mod 100
        If Numero = 0 Then Return Texto
        If Texto <> "" Then Texto &= " "
        If Numero < 30 Then Return Texto & Unidades(Numero)
        Texto &= Decenas(Numero \ 10)
        If Numero Mod 10 > 0 Then Texto &= " Y " & Unidades(Numero Mod 10)
        Return Texto
    End Function

    ' Before MIL and MILLONES, UNO is shortened to UN: VEINTIUN MIL, TREINTA Y UN MILLONES.
    Private Function Apocope(ByVal Texto As String) As String
        Return If(Texto.EndsWith("UNO"), Texto.Substring(0, Texto.Length - 1), Texto)
    End Function

    ''' <summary>
    ''' AES of the UTF-8 text, written as Base64, so a field never holds "|" or a line break.
    ''' </summary>
    Public Function Encriptar(ByVal Texto As String) As String
        Using Cifrado As Aes = Aes.Create()
            Cifrado.Key = Clave
            Dim Datos() As Byte = Encoding.UTF8.GetBytes(Texto)
            Dim Cifrados() As Byte = Cifrado.CreateEncryptor().TransformFinalBlock(Datos, 0, Datos.Length)
            Return Convert.ToBase64String(Cifrado.IV.Concat(Cifrados).ToArray)
        End Using
    End Function

    Public Function Desencriptar(ByVal Texto As String) As String
        Dim Datos() As Byte = Convert.FromBase64String(Texto)
        Using Cifrado As Aes = Aes.Create()
            Cifrado.Key = Clave
            Cifrado.IV = Datos.Take(16).ToArray
            Return Encoding.UTF8.GetString(Cifrado.CreateDecryptor().TransformFinalBlock(Datos, 16, Datos.Length - 16))
        End Using
    End Function

    ''' <summary>
    ''' This workstation's first IPv4 address, or "" when it has none.
    ''' </summary>
    Public Function MiIp() As String
        Try
            For Each Ip As Net.IPAddress In Net.Dns.GetHostAddresses(Net.Dns.GetHostName())
                If Ip.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then Return Ip.ToString
            Next
        Catch ex As Exception
        End Try
        Return ""
    End Function

    Public Sub CrearDirectorios()
        CrearDirectorioConexiones()
    End Sub

    ''' <summary>
    ''' The payroll server's date. When it can't be read, the PC's date is taken, never an earlier
    ''' one.
    ''' </summary>
    Public Function VerFechaSaint() As Date
        Try
            Using Conn As New SqlClient.SqlConnection(ConxSQL)
                Conn.Open()
                Return CDate(New SqlClient.SqlCommand("SELECT GETDATE()", Conn).ExecuteScalar())
            End Using
        Catch ex As Exception
            Return Now
        End Try
    End Function
End Module
