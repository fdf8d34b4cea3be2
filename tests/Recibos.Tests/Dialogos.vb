Imports System.Reflection

''' <summary>
''' Closes every modal dialog that the code under test opens, message boxes included, and keeps
''' their texts, so that no test waits on one.
''' </summary>
Module Dialogos
    Function Cerrando(ByVal Accion As Action) As List(Of String)
        Dim Textos As New List(Of String)
        Dim Reloj As New Timer With {.Interval = 100}
        AddHandler Reloj.Tick,
            Sub()
                For Each Ventana As Form In Application.OpenForms.Cast(Of Form).ToList
                    If Ventana.Modal Then
                        Dim Campo As FieldInfo = Ventana.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        Textos.Add(If(Campo Is Nothing, Ventana.Text, CStr(Campo.GetValue(Ventana))))
                        Ventana.Close()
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
