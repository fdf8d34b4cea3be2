Imports System.Reflection

''' <summary>
''' Closes every modal dialog that the code under test opens, message boxes included, and keeps
''' their texts, so that no test waits on one.
''' </summary>
Module Dialogos
    ''' <summary>
    ''' Runs Accion; a dialog with a button whose text is Boton is answered with it, any other is
    ''' closed.
    ''' </summary>
    Function Cerrando(ByVal Accion As Action, Optional ByVal Boton As String = Nothing) As List(Of String)
        Dim Textos As New List(Of String)
        Dim Reloj As New Timer With {.Interval = 100}
        AddHandler Reloj.Tick,
            Sub()
                For Each Ventana As Form In Application.OpenForms.Cast(Of Form).ToList
                    If Ventana.Modal Then
                        Dim Campo As FieldInfo = Ventana.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        Textos.Add(If(Campo Is Nothing, Ventana.Text, CStr(Campo.GetValue(Ventana))))
                        Dim Respuesta As Button = Ventana.Controls.OfType(Of Button).FirstOrDefault(Function(B) B.Text = Boton)
                        If Respuesta Is Nothing Then Ventana.Close() Else Respuesta.PerformClick()
                    End If
                Next
            End Sub
        Reloj.Start()
        Try
            Accion()
            Application.DoEvents()
        Finally
            Reloj.Dispose()
        End Try
        Return Textos
    End Function
End Module
