' Runs a support request form: the user picks a query or fault report, types the question, then
' email and phone, and the request is sent by email with a text file attached. Construction sets
' the connection, colour and sizing helpers and the language before lanzarPrincipal builds and
' styles the controls. On send, CrearArchivoAsistencia gathers company, licence, machine and user
' data from the licence database, writes the attachment through CrearArchivo and hands the body
' and attachment to the mail service. The shared mInstance keeps a single open form; a second
' button opens a chat link with support instead.
Imports Utilidades
Imports Utilidades.Utilidades1
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Public Class frmPrincipal
    Dim con As Utilidades.ConexionBD

    ''' <summary>
    ''' Licence database connection; every query made through con goes to it.
    ''' </summary>
    Dim cnLicencia As OleDb.OleDbConnection
    Dim cnInformes As OleDb.OleDbConnection
    ''' <summary>
    ''' Sizing helper; the resize handlers rely on it together with anchura and altura.
    ''' </summary>
    Dim redi As Utilidades.Redimensionar
    Dim color As Utilidades.Colorear
    Dim vglb As New VariablesIniciales
    Dim dispo As String
    Dim proce As String
    ''' <summary>
    ''' anchura and altura hold the form size that the next rescale starts from.
    ''' </summary>
    Dim anchura As Double
    Dim altura As Double
    Dim idioma As String
    Dim discoProcesador As String
    Dim nombreBD As String
    Dim idiomaTraductor As Utilidades.Idiomas
    Dim colorBorde As Color
    Dim colorTexto As Color

    Private Shared mInstance As frmPrincipal

    ''' <summary>
    ''' Builds the form on the first call and after the form was closed; later calls bring the
    ''' existing form to the front and ignore the arguments.
    ''' </summary>
    Shared ReadOnly Property Instance(ByVal conexion As OleDb.OleDbConnection, disco As String, proc As String,
                                      ByVal tamaño As Redimensionar, ByVal idiomaTrad As String) As frmPrincipal

        Get
            If mInstance Is Nothing OrElse mInstance.IsDisposed Then
                mInstance = New frmPrincipal(conexion, disco, proc, tamaño, idiomaTrad)
            Else
                mInstance.Activate()
            End If
            Return mInstance
        End Get
    End Property

    ''' <summary>
    ''' Used when a caller already has an open connection, sizing helper and language. color, redi
    ''' and idioma must be set before lanzarPrincipal, because that method reads all three.
    ''' </summary>
    Public Sub New(ByVal conexion As OleDb.OleDbConnection, disco As String, proc As String, ByVal tamaño As Redimensionar, ByVal idiomaTrad As String)
        Me.cnLicencia = conexion
        Me.con = New ConexionBD(cnLicencia)
        dispo = disco
        proce = proc
        Me.color = New Utilidades.Colorear(cnLicencia, dispo, proce, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name + Me.GetType().ToString())
        redi = tamaño
        Me.idioma = idiomaTrad
        discoProcesador = dispo + proce

        AbroConexionInformes()
        nombreBD = obtenerNombreBD()
        lanzarPrincipal()

    End Sub

    ''' <summary>
    ''' Standalone start: the user picks an .mdb file, the helpers are built on that connection, and
    ''' the language is read from it before the controls are created.
    ''' </summary>
    Public Sub New()

        ' dispo and proce are passed ByRef and are filled here, before the Colorear helper and the
        ' queries use them.
        ObtenerDisco_Procesador(dispo, proce)
        SeleccionarBaseDatos()

        con = New ConexionBD(cnLicencia)
        redi = New Redimensionar(cnLicencia, dispo, proce)
        Me.color = New Utilidades.Colorear(cnLicencia, dispo, proce, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name + Me.GetType().ToString())
        discoProcesador = dispo + proce

        AbroConexionInformes()
        nombreBD = obtenerNombreBD()


        Dim rsTraductor As DataTableReader
        idioma = "ESP"

        rsTraductor = con.ConsultaBD_DataTableReader("Select * From radioButones")
        ' idioma stays "ESP" when the table has no row or the column is null.
        If (rsTraductor.Read) Then
            idioma = IIf(IsDBNull(rsTraductor("IdiomaTraductor")), "ESP", rsTraductor("IdiomaTraductor"))
        End If

        lanzarPrincipal()

    End Sub


    Private Sub frmPrincipal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Rebuilds con on load, so later queries use the current cnLicencia.
        con = New ConexionBD(cnLicencia)
        PantallaInicial()
    End Sub

    Sub PantallaInicial()  'para que se resalte el enfoque de los objetos donde esté el foco
        Panel4.Location = fr_botones.Location
        Label5.BackColor = color.ObtenerColor_Foco()
        Label2.BackColor = color.ObtenerColor_Foco()
        Label4.BackColor = color.ObtenerColor_Foco()
    End Sub

    Private Sub txtConsulta_GotFocus(sender As Object, e As EventArgs) Handles txtConsulta.GotFocus
        sender.BackColor = color.ObtenerColor_Foco
    End Sub

    Private Sub txtConsulta_LostFocus(sender As Object, e As EventArgs) Handles txtConsulta.LostFocus
        sender.BackColor = color.ObtenerColortextBox
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Panel2 opens only when a request type is chosen; optConsulta is checked by default.
        If optConsulta.Checked Or optAveria.Checked = True Then
            Panel2.Visible = True
        End If
    End Sub

    Private Sub cmdEnviar_Click(sender As Object, e As EventArgs) Handles cmdEnviar.Click
        If IsValidEmail(txtEmail.Text) Then
            CrearArchivoAsistencia() 'se prepara el archivo para su posterior envio
        Else
            lblEmailNoValido.Visible = True
        End If

    End Sub
    Public Function IsValidEmail(ByVal email As String) As Boolean
        If email = String.Empty Then
            Return False
        Else
            Dim regex As New Regex("^[a-z][a-z|0-9|]*([_][a-z|0-9]+)*([.][a-z|0-9]+([_][a-z|0-9]+)*)?@[a-z][a-z|0-9|]*\.([a-z][a-z|0-9]*(\.[a-z][a-z|0-9]*)?)$")
            Dim match As Match = regex.Match(email)
            Return match.Captures.Count
        End If

    End Function

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' The question must be longer than 40 characters before the email and phone panel appears:
        ' 40 characters keeps focus on the text box, 41 moves on.
        If txtConsulta.Text.Length > 40 Then
            Panel3.Visible = True
        Else
            txtConsulta.Focus()
        End If

    End Sub

    Private Sub CrearArchivoAsistencia()  'se crea un archivo con el contenido completo que se enviará  por Correo
        ' Without network and a ping answered within 200 ms, nothing is written or sent and only a
        ' message is shown.
        If Me.HayConexionInternet() Then
            Panel4.Visible = True
            ' The bar goes 2, 6, 10, 15, 19, 23 as the steps finish; each product branch below
            ' adds the same 4.
            progreso.Value = 2
            With progreso
                .Value += 4
                Dim datoNombre As String = ""
                Dim tipo As String = ""
                Dim usuario As String = ""
                Dim paisUsuario = System.Globalization.RegionInfo.CurrentRegion.EnglishName
                Dim version As String = VERSION_RECIENTE
                Dim rs As DataTableReader
                rs = con.ConsultaBD_DataTableReader("SELECT E_Nombre FROM [EMPRESA]")  'datos de la empresa
                If (rs.Read) Then
                    datoNombre = IIf(IsDBNull(rs("E_Nombre")), "", rs("E_Nombre"))
                End If
                ' Example: "Café_Uno" loses the underscore to become "CaféUno". FormD then splits
                ' é into e plus an accent mark, and the regex drops that mark, giving "CafeUno".
                datoNombre = datoNombre.Replace("_", "")  'se recorta el nombre de la empresa
                datoNombre = datoNombre.Normalize(NormalizationForm.FormD)  'se eliminan tildes
                Dim regex As New Regex("[^a-zA-Z0-9-' 'ñÑ/]")
                datoNombre = regex.Replace(datoNombre, "")  'se eliminan caracteres especiales.

                ' The machine key is disk plus processor with single quotes doubled, so "C'1" and
                ' "X" give "C''1X" inside the literal.
                rs = con.ConsultaBD_DataTableReader("select Parametros from [VariablesGlobales] where Disco = '" & (dispo & proce).Replace("'", "''") & "'")
                If (rs.Read) Then
                    usuario = rs("Parametros")
                End If

                .Value += 4
                If optConsulta.Checked Then
                    tipo = ASUSRORCON
                ElseIf optAveria.Checked Then
                    tipo = ASUSRORAVE
                End If

                Dim util = New Utilidades1(con, dispo, proce, nombreBD, Application.StartupPath)  'se asgina un nombre al producto dependiendo del tipo
                Dim tipoLic As Integer = util.ObtenerTipoLic()
                ' Each known licence type maps to a label constant; any value not listed, for
                ' example 5, 6 or 7, falls to PROV_CONTRATO.
                Select Case tipoLic
                    Case 0
                        version = VERSION_RECIENTE
                    Case 1
                        version = ANUAL
                    Case 2
                        version = PERPETUA
                    Case 3
                        version = SUSCRIPCION
                    Case 4
                        version = RENTING
                    Case 8
                        version = USUARIOS
                    Case Else
                        version = PROV_CONTRATO
                End Select

                Dim fechaCad As String
                ' Demo licences skip the expiry lookup and report SIN_DEFINIR.
                If tipoLic = TIPO_DEMO Then
                    fechaCad = SIN_DEFINIR
                Else
                    fechaCad = util.ObtenerFechaCaducidad().ToShortDateString()
                End If

                Dim producto As String = nombreBD
                If (nombreBD = PRODUCT_NAME_V2_GARROMEX) Then
                    producto = "GarroMex V2"
                End If

                .Value += 5
                Dim fechaultimaLicencia As String = ""
                Dim asuntoCorreo As String = "Solicitud de asistencia"
                ' The product name and the mail subject depend on which product constant the
                ' database name contains; when neither matches, the defaults set above are kept.
                If nombreBD.Contains(PRODUCT_NAME_GARROMEX2) Then
                    producto = Replace(producto, PRODUCT_NAME_GARROMEX2, "")
                    producto = "Velnovia-GestinV1" & producto
                    asuntoCorreo = "VELNOVIA-GESTIÓN default "
                    .Value += 4
                ElseIf nombreBD.Contains(PRODUCT_NAME_V2_GARROMEX) Then
                    asuntoCorreo = PRODUCT_NAME_V2_GARROMEX_RENOVLIC
                    .Value += 4
                Else
                    .Value += 4
                End If

                Dim idepro As String = versionPassword() 'obtenemos version y password
                Dim nombreProc As String = nombreProcesador()  'obtenemos procesadores.
                Dim numeroUsuarios As String = numUsuarios()

                Dim cuerpo As String
                ' The full mail body: one labelled line per field, each ended with CR LF.
                cuerpo = EMPRESA & datoNombre & vbCrLf & _
                                DE & txtEmail.Text & vbCrLf & _
                                PARA & producto & vbCrLf & _
                                ASUNTO & producto & " " & datoNombre & vbCrLf & _
                                CONSULTA & txtConsulta.Text & vbCrLf & _
                                FECHA & DateTime.Now() & vbCrLf & _
                                USERX & usuario & vbCrLf & _
                                TLF & txtTelefono.Text & vbCrLf & _
                                PAIS & paisUsuario & vbCrLf & _
                                TIPOLICENCIA & version & vbCrLf & _
                                DISCO & dispo & vbCrLf & _
                                PROCPROCESADOR & proce & vbCrLf & _
                                FECHACADUCIDAD & fechaCad & vbCrLf & _
                                NUMERODEUSUARIOS & numeroUsuarios & vbCrLf & _
                                ID & idepro & vbCrLf & _
                                PROCESADOR & nombreProc & vbCrLf

                Dim contenidoArchivo As String
                ' The attachment holds only the email, the product and the question; the other
                ' data travels in the body.
                contenidoArchivo = txtEmail.Text & vbCrLf & _
                            producto & vbCrLf & _
                            txtConsulta.Text & vbCrLf

                CrearArchivo(contenidoArchivo)

                Dim listaAttachments As New List(Of String)
                listaAttachments.Add(Application.StartupPath & "\" & txtEmail.Text.Split("@")(0) & ".txt")
                Dim correo As New ServicioCorreos.EnviarCorreo(con, datoNombre, ASUNTOAS + producto + " " + datoNombre, cuerpo, asuntoCorreo, listaAttachments, "", "Soporte")
                correo.EnviarAsistencia()
                .Value += 4
                ' The progress panel is hidden again only after the mail call returns.
                Panel4.Visible = False
                lblInfoNoDatos.Visible = False
            End With
        Else
            MsgBox(ERROR_INTERNETCONN, vbExclamation, PRODUCT_NAME_GESTIN)
        End If
    End Sub

    ''' <summary>
    ''' Replaces any earlier file with the same name. UTF8Encoding(True) gives GetPreamble a BOM,
    ''' but GetBytes returns only the encoded text, so info carries no BOM.
    ''' </summary>
    Public Sub CrearArchivo(ByVal cadena As String)
        Dim route As String = Application.StartupPath & "\" & txtEmail.Text.Split("@")(0) & ".txt"
        If File.Exists(route) Then
            File.Delete(route)
        End If
        Dim fs As FileStream = File.Create(route)
        Dim info As Byte() = New UTF8Encoding(True).GetBytes(cadena)
        fs.Write(info, 0, info.Length)
        fs.Close()
    End Sub


    ''' <summary>
    ''' Returns 0 when the machine has no LICENCIA row; Val also gives 0 for non-numeric text.
    ''' </summary>
    Friend Function numUsuarios() As Long
        Dim cantidadUsuarios As Long = 0
        Dim rs As DataTableReader
        rs = con.ConsultaBD_DataTableReader("SELECT Usuarios FROM [LICENCIA] where Disco = '" & (dispo & proce).Replace("'", "''") & "'")
        If rs.Read Then
            cantidadUsuarios = Val(rs("Usuarios"))
        End If
        rs.Close()
        Return cantidadUsuarios
    End Function

    ''' <summary>
    ''' Returns VERSION_A_COL unless a row comes back with a non-null VersıPass.
    ''' </summary>
    Friend Function versionPassword() As Long
        Dim version As Long = VERSION_A_COL
        Dim tabla As String = ""  'tablas 
        Dim whereClause As String = ""

        Dim rs As DataTableReader
        rs = con.ConsultaBD_DataTableReader(tabla & whereClause)
        If (rs.Read) Then
            If (Not IsDBNull(rs("VersıPass"))) Then
                version = rs("VersıPass")
            End If
        End If
        rs.Close()
        Return version
    End Function

    ''' <summary>
    ''' Returns an empty string when no row matches or NombrePro is null.
    ''' </summary>
    Friend Function nombreProcesador() As String

        Dim procesador As String = ""
        Dim processorFinal As String = ""

        processorFinal = vglb.LocalizarProcesador(procesador)
        Dim nombreProDato As String = ""

        Dim consulta As String = "SELECT NombrePro FROM LICENCIA Where Disco = '" & (dispo & procesador).Replace("'", "''") & "'"

        Dim rs As DataTableReader
        rs = con.ConsultaBD_DataTableReader(consulta)
        If (rs.Read) Then
            If (Not IsDBNull(rs("NombrePro"))) Then
                nombreProDato = rs("NombrePro")
            End If
        End If
        rs.Close()
        Return nombreProDato
    End Function

    Private Function HayConexionInternet() As Boolean
        Dim servidorRespondio As Boolean = False
        If My.Computer.Network.IsAvailable Then
            If (My.Computer.Network.Ping("www.google.com", 200)) Then servidorRespondio = True
        End If
        Return servidorRespondio
    End Function


    Private Sub txtEmail_TextChanged(sender As Object, e As EventArgs) Handles txtEmail.TextChanged
        lblEmailNoValido.Visible = False
    End Sub

    Private Sub frHijo_Paint(sender As Object, e As PaintEventArgs) Handles frHijo.Paint

    End Sub

    Private Sub Label1_Paint(sender As Object, e As PaintEventArgs) Handles Label3.Paint, Label1.Paint
        sender.BackColor = System.Drawing.Color.Transparent

    End Sub


    ''' <summary>
    ''' Spaces in the message become %20, so "hola mundo" is sent as "hola%20mundo". The link opens
    ''' through the system's default handler, and the form then closes.
    ''' </summary>
    Sub EnvioMensaje(ByVal prefijo As String, ByVal telefono As String, ByVal mensaje As String)
        Dim numero As String
        numero = prefijo & telefono
        numero = Regex.Replace(numero, "[^\0-9]", String.Empty)
        mensaje = mensaje.Replace(" ", "%20")
        Process.Start("https://api.whatsapp.com/send?phone=" & numero & "&text=" & mensaje)
        Me.Close()

    End Sub


    ''' <summary>
    ''' Handles both the picture and Label9. The support number depends on the database name, and
    ''' the message is already encoded, so EnvioMensaje's replace changes nothing in it.
    ''' </summary>
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click, Label9.Click
        Dim mensaje As String = "Llamada%20de%20Asistencia%20Velnovia"
        Dim telefono As String = "600123456"
        If nombreBD.Contains(PRODUCT_NAME_GARROMEX2) Then
            telefono = "600654321"
        ElseIf nombreBD.Contains(PRODUCT_NAME_V2_GARROMEX) Then
            telefono = "600123456"
        End If
        EnvioMensaje("34", telefono, mensaje)

    End Sub

    Private Sub cmd_Salir_Click(sender As Object, e As EventArgs) Handles cmd_Salir.Click

        ' Clearing the shared instance lets the next Instance call build a fresh form.
        mInstance = Nothing
        Me.Close()
    End Sub

    Private Sub ImagenTitulo_Click(sender As Object, e As EventArgs) Handles ImagenTitulo.Click
        ' Shows the name of the running assembly.
        lblDll.Text = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        lblDll.Visible = True
    End Sub


    ''' <summary>
    ''' InitializeComponent runs here rather than in a constructor, so no control exists until this
    ''' method is called; the styling, resizing and translation below need those controls.
    ''' </summary>
    Sub lanzarPrincipal()

        InitializeComponent()

        color.ColorearFormulario(Me)
        redi.ObtenerDimensiones(anchura, altura)
        redi.CambiarTamaño(Me, Me.Width, Me.Height, anchura, altura, True)
        ' After scaling to the screen, the scaled size becomes the baseline for the resize
        ' handlers.
        Me.anchura = Me.Width 'se reobtienen las dimensiones del formulario vinculado a pantalla.
        Me.altura = Me.Height
        traducirSub()
        colorTexto = color.Obtenercolorletra
        ' The exit button's border colour is read only after ColorearFormulario has styled the
        ' form.
        colorBorde = Me.cmd_Salir.FlatAppearance.BorderColor
    End Sub

    Private Sub traducirSub()

        ' Spanish is the layout's own language, so only other languages load the translator.
        If (idioma <> "ESP") Then
            idiomaTraductor = New Utilidades.Idiomas
            idiomaTraductor.TraducirFormulario(Me.cnLicencia, Me)
        End If
    End Sub

    Public Sub AbroConexionInformes()
        Dim cadena As String
        cadena = "provider=Microsoft.Jet.OLEDB.4.0;"
        Me.cnInformes = New OleDb.OleDbConnection(cadena)
    End Sub

    ''' <summary>
    ''' Cancelling the dialog leaves cnLicencia unset. An error while opening the file is shown,
    ''' and the connection is kept unopened.
    ''' </summary>
    Private Sub SeleccionarBaseDatos()
        Dim dialogo As New OpenFileDialog()
        dialogo.Title = "Seleccione la base de datos"
        dialogo.InitialDirectory = "C:\"
        dialogo.Filter = "Base de datos (*.mdb)|*.mdb"
        dialogo.FilterIndex = 1
        dialogo.RestoreDirectory = True
        If dialogo.ShowDialog() = DialogResult.OK Then
            Try
                Dim ruta As String = dialogo.FileName
                If ruta.Length > 0 Then
                    Dim cadena As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ruta
                    cnLicencia = New OleDb.OleDbConnection(cadena)
                    cnLicencia.Open()
                End If
            Catch ex As Exception
                MessageBox.Show("Error al abrir la base de datos: " & ex.Message)
            End Try
        End If
    End Sub

    Public Sub ObtenerDisco_Procesador(ByRef disco As String, ByRef procesador As String)
        ' Both values are reset first, so callers get empty strings when LICENCIA has no row.
        disco = ""
        procesador = ""
        Dim cadena As String = "provider=Microsoft.Jet.OLEDB.4.0;"
        cadena &= "Data Source=" & vglb.rutaBDPPal
        Dim cn As New OleDb.OleDbConnection(cadena)
        cn.Open()
        Dim conexion As New ConexionBD(cn)
        Dim rs As DataTableReader = conexion.ConsultaBD_DataTableReader("SELECT Disco, Procesador FROM LICENCIA")
        If rs.Read Then
            disco = rs("Disco")
            procesador = rs("Procesador")
        End If
        cn.Close()
    End Sub

    ''' <summary>
    ''' Reads the language the same way as the parameterless constructor; idioma is changed only
    ''' when a row exists.
    ''' </summary>
    Sub ObtenerIdioma()
        Dim rs As DataTableReader
        Dim strSQL As String
        strSQL = "Select * From radioButones"

        rs = con.ConsultaBD_DataTableReader(strSQL)

        If rs.Read Then
            idioma = IIf(IsDBNull(rs("IdiomaTraductor")), "ESP", rs("IdiomaTraductor"))
        End If
    End Sub

    Public Function obtenerNombreBD() As String
        Dim bdEmpresa As String = ""
        ' Without a database (the file dialog was cancelled) there is no name.
        If cnLicencia Is Nothing Then Return bdEmpresa
        ' Fallback name: the file name up to its first underscore, in capitals. For example,
        ' "abc_2.mdb" gives "ABC".
        bdEmpresa = Split(Path.GetFileName(cnLicencia.DataSource), "_")(0)
        ' When the connection string contains "data source" or "server" and names a database, the
        ' connection's Database property is used instead; a Jet file names none.
        If ((LCase(con._conexion.ConnectionString).Contains("data source")) Or (LCase(con._conexion.ConnectionString).Contains("server"))) AndAlso cnLicencia.Database <> "" Then
            bdEmpresa = cnLicencia.Database
        End If
        Return UCase(bdEmpresa)
    End Function

    ''' <summary>
    ''' Records the size before the drag, so ResizeEnd can scale the controls from it.
    ''' </summary>
    Private Sub frmPrincipal_ResizeBegin(sender As Object, e As EventArgs) Handles MyBase.ResizeBegin
        anchura = Me.Width
        altura = Me.Height
    End Sub

    Private Sub frmPrincipal_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        Dim anchoActual As Double = Me.Width
        Dim altoActual As Double = Me.Height
        ' The form is put back to its old size so that CambiarTamaño can scale it, with its
        ' controls, from the old size to the size the user dragged to. The result becomes the new
        ' baseline.
        Me.Width = CInt(anchura)
        Me.Height = CInt(altura)
        redi.CambiarTamaño(Me, anchura, altura, anchoActual, altoActual, True)
        anchura = Me.Width
        altura = Me.Height
    End Sub

    Private Sub frmPrincipal_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Only maximising is rescaled here; other size changes wait for ResizeEnd.
        If WindowState = FormWindowState.Maximized Then
            Dim anchoActual As Double = Me.Width
            Dim altoActual As Double = Me.Height
            Me.Width = CInt(anchura)
            Me.Height = CInt(altura)
            redi.CambiarTamaño(Me, anchura, altura, anchoActual, altoActual, True)
            anchura = Me.Width
            altura = Me.Height
        End If
    End Sub

End Class
