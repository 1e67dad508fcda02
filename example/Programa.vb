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
        ' The library's OleDbConnection, by name: System.Data holds a type of the same name.
        Dim cn As Object = System.Activator.CreateInstance(GetType(frmPrincipal).Assembly.GetType("System.Data.OleDb.OleDbConnection"), "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & New Utilidades.VariablesIniciales().rutaBDPPal)
        cn.Open()
        Dim tamaño As New Utilidades.Redimensionar(cn, "DISCO01", "PROC01")
        If formulario = "testimonio" Then
            Application.Run(frmTestimonio.Instance(cn, "DISCO01", "PROC01", tamaño, idioma))
        Else
            Application.Run(frmPrincipal.Instance(cn, "DISCO01", "PROC01", tamaño, idioma))
        End If
    End Sub
End Module
