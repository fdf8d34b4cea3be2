Imports Recibos

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Parallel runs are disabled for the whole assembly because the tests read and write shared values
''' such as DTE, Form2 and BotonPres.
''' </summary>
Public Class UtilitariosTests
    <Fact>
    Public Sub NumLetrasSigueLasReglasDelCastellano()
        ' UNO alone, UN before MIL and MILLON(ES), and MIL alone is not UN MIL.
        Assert.Equal("UNO CON 00/100", NumLetras("1"))
        Assert.Equal("VEINTIUNO CON 00/100", NumLetras("21"))
        ' VEINTIUNO shortens to VEINTIUN before MIL, just as UNO becomes UN before MILLON.
        Assert.Equal("VEINTIUN MIL CON 00/100", NumLetras("21000"))
        Assert.Equal("MIL CON 00/100", NumLetras("1000"))
        Assert.Equal("UN MILLON CON 00/100", NumLetras("1000000"))
        ' 31201101 splits into 31 millions, 201 thousands and 101.
        Assert.Equal("TREINTA Y UN MILLONES DOSCIENTOS UN MIL CIENTO UNO CON 00/100", NumLetras("31201101"))
        ' CIEN alone, CIENTO followed by more.
        Assert.Equal("CIEN CON 00/100", NumLetras("100"))
        ' The thousands group 100 reads CIEN on its own, while the units group 116 reads CIENTO
        ' DIECISEIS.
        Assert.Equal("CIEN MIL CIENTO DIECISEIS CON 00/100", NumLetras("100116"))
        ' The irregular hundreds.
        Assert.Equal("QUINIENTOS SETECIENTOS NOVECIENTOS", String.Join(" ", {NumLetras("500"), NumLetras("700"), NumLetras("900")}).Replace(" CON 00/100", ""))
        ' Cents as NN/100, rounded to two places.
        Assert.Equal("MIL DOSCIENTOS TREINTA Y CUATRO CON 50/100", NumLetras("1234.5"))
        Assert.Equal("CERO CON 07/100", NumLetras("0.07"))
        ' 10.999 rounds to 11.00, so the rounding carries into the whole part and the cents become
        ' 00.
        Assert.Equal("ONCE CON 00/100", NumLetras("10.999"))
    End Sub

    <Fact>
    Public Sub PerfilGuardadoSeLeeDesencriptado()
        Preparar()
        ' The password contains "|" and ";" to check that these characters survive saving and
        ' reading back.
        LlenarForm2("sa", "clave|con;signos")
        InsertarRegConex()
        Dim Texto As String = IO.File.ReadAllText(Conex.Dir_ConexApp)
        ' The file at Conex.Dir_ConexApp must contain neither the password nor the company name in
        ' plain text.
        Assert.DoesNotContain("clave|con", Texto)
        Assert.DoesNotContain("Empresa de Prueba", Texto)
        Dim Perfil As DataRow = MostrarConexiones().Rows(0)
        Assert.Equal("clave|con;signos", Perfil("Pass"))
        Assert.Equal("Empresa de Prueba", Perfil("Descrip"))
        Assert.Equal("1", Perfil("Status"))
        ' The connection string includes the password exactly as entered, semicolon and all.
        Assert.Equal("Data Source=127.0.0.1; initial catalog = SWNOMMSSQL; user id =sa; password =clave|con;signos", Perfil("CadConex"))
    End Sub

    <Fact>
    Public Sub Form4ContestaSeleccionTodoONada()
        ' Each case pairs a button name with the value BotonPres should hold after the click, and
        ' Button3 leaves the question text unchanged.
        For Each Caso In {({"Button1", "Seleccion"}), ({"Button2", "Todo"}), ({"Button3", "Eliminar tareas?"})}
            ' BotonPres is reset on each pass because the previous click overwrote it.
            BotonPres = "Eliminar tareas?"
            Dim Pregunta As New Form4
            Pregunta.Show()
            ' After Show, Label1 displays the text held in BotonPres.
            Assert.Equal("Eliminar tareas?", Pregunta.Label1.Text)
            CType(Pregunta.Controls(Caso(0)), Button).PerformClick()
            Assert.Equal(Caso(1), BotonPres)
            ' Every button closes the form, and closing a form opened with Show disposes it.
            Assert.True(Pregunta.IsDisposed)
        Next
    End Sub
End Class
