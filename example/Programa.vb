' Example host: does the host program's part and no more. It opens the sample database named by
' rutaBDPPal in Ejemplo.exe.config and shows one of the library's dialogs for the sample machine.
' Arguments: [principal|testimonio] [language code, or "solo" for the standalone start].
Module Programa
    Sub Main(ByVal args As String())
        Dim formulario As String = If(args.Length > 0, args(0), "principal")
        Dim idioma As String = If(args.Length > 1, args(1), "ESP")
        If idioma = "solo" Then
            Application.Run(If(formulario = "testimonio", New frmTestimonio(), CType(New frmPrincipal(), Form)))
            Return
        End If
        ' The library's OleDbConnection (stubs/), held as Object: this host doesn't reference System.Data.
        Dim cn As Object = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & New Utilidades.VariablesIniciales().rutaBDPPal)
        cn.Open()
        ' Bound at run time: a call that takes the connection would need System.Data.
        Dim tamaño As Object = System.Activator.CreateInstance(GetType(Utilidades.Redimensionar), cn, "DISCO01", "PROC01")
        Dim tipo As System.Type = If(formulario = "testimonio", GetType(frmTestimonio), GetType(frmPrincipal))
        Application.Run(tipo.GetProperty("Instance").GetValue(Nothing, {cn, "DISCO01", "PROC01", tamaño, idioma}))
    End Sub
End Module
