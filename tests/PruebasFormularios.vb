' The jobs of both dialogs, opened as a host opens them: on the sample database built from
' src/BDPrincipal.sql, through their shared Instance, for the sample machine DISCO01/PROC01.
Imports System.IO
Imports Mono.Data.Sqlite

''' <summary>
''' xUnit builds a new instance for each test, so the constructor rebuilds the sample database
''' before every test and Dispose closes whatever main form the test left open.
''' </summary>
Public Class PruebasFormularios
    Implements IDisposable

    ''' <summary>
    ''' Held as Object, so every call on it and every argument built from it is bound at run time.
    ''' </summary>
    Private ReadOnly cn As Object
    ''' <summary>
    ''' The main form that AbrirPrincipal opened last, kept so that Dispose can close it.
    ''' </summary>
    Private principal As frmPrincipal

    Public Sub New()
        ' The relative paths below, such as BDPrincipal.mdb, BDPrincipal.sql and the correo
        ' folder, resolve beside the test assembly.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' Starting from no file means rows written by an earlier test never reach this one.
        File.Delete("BDPrincipal.mdb")
        Using sqlite As New SqliteConnection("Data Source=BDPrincipal.mdb;Version=3")
            sqlite.Open()
            Using cmd = sqlite.CreateCommand()
                ' The whole script is passed as one command text.
                cmd.CommandText = File.ReadAllText("BDPrincipal.sql")
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ' The library's OleDbConnection, by name: System.Data holds a type of the same name.
        cn = Activator.CreateInstance(GetType(frmPrincipal).Assembly.GetType("System.Data.OleDb.OleDbConnection"), "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.GetFullPath("BDPrincipal.mdb"))
        ' The library's Open raises FileNotFoundException when the file is missing, so this runs
        ' after the file is built.
        cn.Open()
    End Sub

    Private Function AbrirPrincipal(ByVal idioma As String) As frmPrincipal
        ' The arguments follow the order that Programa passes to Instance: connection, disk,
        ' processor, sizer, language.
        principal = frmPrincipal.Instance(cn, "DISCO01", "PROC01", New Utilidades.Redimensionar(cn, "DISCO01", "PROC01"), idioma)
        principal.Show()
        ' Lets the form handle its pending messages before the test asserts on it.
        Application.DoEvents()
        Return principal
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes through cmd_Salir, the button that the later tests show makes Instance build a
        ' new form.
        If principal IsNot Nothing AndAlso Not principal.IsDisposed Then principal.cmd_Salir.PerformClick()
    End Sub

    <Fact>
    Public Sub Principal_EnviaLaSolicitudConAdjuntoYCorreo()
        ' A failed ping would open a modal message box: www.google.com must point at this machine.
        Assert.True(New Microsoft.VisualBasic.Devices.Network().Ping("www.google.com", 200), "www.google.com does not answer")
        ' Clears the pickup folder so that Single below finds only the mail this test sends.
        If Directory.Exists("correo") Then Directory.Delete("correo", True)
        Dim frm = AbrirPrincipal("ESP")
        frm.optConsulta.Checked = True
        frm.Button1.PerformClick()
        frm.txtConsulta.Text = "La factura de marzo no se imprime con el logotipo."
        frm.Button2.PerformClick()
        frm.txtEmail.Text = "cliente@dominio.com"
        frm.txtTelefono.Text = "600111222"
        frm.cmdEnviar.PerformClick()

        ' The attachment holds the email, the database name in capitals and the query, each
        ' followed by CRLF.
        Assert.Equal("cliente@dominio.com" & vbCrLf & "BDPRINCIPAL.MDB" & vbCrLf & frm.txtConsulta.Text & vbCrLf,
                     File.ReadAllText(Application.StartupPath & "\cliente.txt"))
        Dim correo = File.ReadAllText(Directory.GetFiles("correo", "*.eml").Single())
        Assert.Contains("Asistencia BDPRINCIPAL.MDB CafeUno", correo)
        Assert.Contains("filename=cliente.txt", correo)
        ' Adding 10 skips "base64" (6 characters) and two CRLF (4) to reach the encoded body,
        ' which runs up to the next blank line.
        Dim inicio = correo.IndexOf("base64" & vbCrLf & vbCrLf) + 10
        Dim cuerpo = Text.Encoding.UTF8.GetString(Convert.FromBase64String(correo.Substring(inicio, correo.IndexOf(vbCrLf & vbCrLf, inicio) - inicio)))
        For Each linea In {"Empresa: CafeUno SL", "De: cliente@dominio.com", "Para: BDPRINCIPAL.MDB", "Consulta: " & frm.txtConsulta.Text,
                           "Usuario: usuario1", "Teléfono: 600111222", "Tipo de licencia: Anual", "Disco: DISCO01",
                           "Procesador: PROC01", "Número de usuarios: 5"}
            Assert.Contains(linea & vbCrLf, cuerpo)
        Next
        Assert.False(frm.Panel4.Visible)
    End Sub

    <Fact>
    Public Sub Principal_PasosYCorreoNoValido()
        Dim frm = AbrirPrincipal("ESP")
        Assert.False(frm.Panel2.Visible)
        frm.Button1.PerformClick()
        Assert.True(frm.Panel2.Visible)
        ' 40 characters are not enough to reach the third step; one more, 41, is.
        frm.txtConsulta.Text = New String("a"c, 40)
        frm.Button2.PerformClick()
        Assert.False(frm.Panel3.Visible)
        frm.txtConsulta.Text &= "a"
        frm.Button2.PerformClick()
        Assert.True(frm.Panel3.Visible)

        ' Deleted first, so the check after the loop shows that no rejected address wrote the
        ' file.
        File.Delete(Application.StartupPath & "\Cliente.txt")
        ' Each is rejected: empty, a capital letter, no dot after the @, no @.
        For Each email In {"", "Cliente@dominio.com", "cliente@dominio", "cliente dominio.com"}
            frm.txtEmail.Text = email
            frm.cmdEnviar.PerformClick()
            Assert.True(frm.lblEmailNoValido.Visible, email)
        Next
        Assert.False(File.Exists(Application.StartupPath & "\Cliente.txt"))
        ' Editing the address hides the warning again.
        frm.txtEmail.Text = "c"
        Assert.False(frm.lblEmailNoValido.Visible)
    End Sub

    <Fact>
    Public Sub Principal_TraduceColoreaYEscala()
        Dim frm = AbrirPrincipal("ESP")
        Assert.Equal("Solicitud de asistencia", frm.lblTitulo.Text)
        frm.cmd_Salir.PerformClick()

        frm = AbrirPrincipal("ENG")
        Assert.Equal("Support request", frm.lblTitulo.Text)
        Assert.Equal("Next", frm.Button2.Text)
        Assert.Equal(ColorTranslator.FromHtml("#2D2D30"), frm.BackColor)
        Assert.Equal(Color.SteelBlue, frm.cmdEnviar.FlatAppearance.BorderColor)
        ' After scaling, the form takes this size and frHijo's right edge must land within its
        ' width.
        Assert.Equal(New Size(840, 540), frm.Size)
        Assert.InRange(frm.frHijo.Right, 800, 840)

        frm.Button1.PerformClick()
        frm.txtConsulta.Focus()
        Application.DoEvents()
        ' The focused text box takes the focus colour, and it returns to white once focus leaves
        ' it.
        Assert.Equal(ColorTranslator.FromHtml("#007ACC"), frm.txtConsulta.BackColor)
        frm.optAveria.Focus()
        Application.DoEvents()
        Assert.Equal(Color.White, frm.txtConsulta.BackColor)
    End Sub

    <Fact>
    Public Sub Principal_InstanciaUnicaYDiscoDeLaBDPrincipal()
        Dim frm = AbrirPrincipal("ESP")
        ' While the form is open, Instance returns it even when another language is asked for.
        Assert.Same(frm, AbrirPrincipal("ENG"))
        Dim disco As String = "x", procesador As String = "x"
        ' Both start as "x", so the check shows that the call wrote them.
        frm.ObtenerDisco_Procesador(disco, procesador)
        Assert.Equal({"DISCO01", "PROC01"}, {disco, procesador})
        frm.cmd_Salir.PerformClick()
        Dim nuevo = AbrirPrincipal("ESP")
        Assert.NotSame(frm, nuevo)
        ' Closed by its close box, not by cmd_Salir, it is built again too.
        nuevo.Close()
        Assert.False(AbrirPrincipal("ESP").IsDisposed)
    End Sub

    <Fact>
    Public Sub Testimonio_AbreCuentaYSeCierra()
        Dim frm = frmTestimonio.Instance(cn, "DISCO01", "PROC01", New Utilidades.Redimensionar(cn, "DISCO01", "PROC01"), "esp")
        frm.Show()
        Application.DoEvents()
        Assert.Equal(ColorTranslator.FromHtml("#202020"), frm.BackColor)
        Assert.Equal(New Size(840, 540), frm.Size)
        frm.txtConsulta.Text = "hola"
        ' The label shows the count of characters typed: "hola" gives 4.
        Assert.Equal("4", frm.lblCararac.Text)
        ' The open form comes back even with empty arguments, so they matter only when a form is
        ' built.
        Assert.Same(frm, frmTestimonio.Instance(cn, "", "", Nothing, ""))
        frm.cmd_Salir.PerformClick()
        Assert.True(frm.IsDisposed)
        Dim nuevo = frmTestimonio.Instance(cn, "DISCO01", "PROC01", New Utilidades.Redimensionar(cn, "DISCO01", "PROC01"), "esp")
        Assert.NotSame(frm, nuevo)
        nuevo.Close()
    End Sub
End Class
