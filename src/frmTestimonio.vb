' Collects a support question or testimonial and emails it, together with company, licence and
' machine data, once a network check passes. The first constructor receives an open connection,
' the machine folder and processor, a sizing helper and a language code. The second constructor
' asks the user for a .mdb file, reads the folder and processor from the main database, and reads
' the language from datosusuario. Both constructors end in lanzarPrincipal, which builds, colours,
' resizes and translates the form. Instance keeps one open window, and FormClosing clears it.
' Sending goes cmdEnviar_Click, then EnviarConsulta, then HayConexion, then the Obtener* lookups,
' then ServicioCorreos.
Imports System.Data.OleDb
Imports System.Text
Imports System.IO
Imports System.Text.RegularExpressions

Public Class frmTestimonio
#Region "Variables que nos pasan"
    Dim bdInformes As OleDbConnection
    ''' <summary>
    ''' Company database connection, either passed in or opened from the file dialog; objConBD runs
    ''' every query of this form through it.
    ''' </summary>
    Dim bd As OleDbConnection
    Dim nombreBDEmpresa As String
    Dim objRedimensionar As Utilidades.Redimensionar
    Dim objcolor As Utilidades.Colorear
    Dim clasevariablesIniciales As Utilidades.VariablesIniciales
    Dim StrDisco As String
    Dim StrProcesador As String
    ''' <summary>
    ''' Filled ByRef by ObtenerDimensiones, then overwritten in lanzarPrincipal with the form's size
    ''' after scaling.
    ''' </summary>
    Dim wAncho As Double
    Dim wAlto As Double
    Dim idioma As String
    Dim discoProcesador As String
    Dim claseIdioma As Utilidades.Idiomas
    Dim colorBorde As Color
    Dim colorTexto As Color
    Dim objConBD As Utilidades.ConexionBD
#End Region
    ''' <summary>
    ''' Shared single-window reference; set by Instance and reset to Nothing in FormClosing.
    ''' </summary>
    Private Shared instancia As frmTestimonio

    ''' <summary>
    ''' Order matters here: objConBD must exist before obtenerNombreBD reads objConBD._conexion, and
    ''' objcolor and objRedimensionar must be set before lanzarPrincipal uses them, so controls only
    ''' exist at the end.
    ''' </summary>
    Public Sub New(ByVal conexion As OleDb.OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Utilidades.Redimensionar, ByVal idiomaTrad As String)

        clasevariablesIniciales = New Utilidades.VariablesIniciales
        bd = conexion
        objConBD = New Utilidades.ConexionBD(bd)
        StrDisco = disco
        StrProcesador = proc
        objcolor = New Utilidades.Colorear(bd, StrDisco, StrProcesador, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & "." & Me.GetType.ToString)
        objRedimensionar = tamaño

        idioma = idiomaTrad
        discoProcesador = StrDisco & StrProcesador
        AbroConexionInformes()
        'Obtengo el nombre de la empresa
        nombreBDEmpresa = obtenerNombreBD()
        Me.lanzarPrincipal()
    End Sub
    ''' <summary>
    ''' ObtenerDisco_Procesador runs first because Redimensionar and Colorear need StrDisco and
    ''' StrProcesador. When the file dialog is cancelled, bd stays Nothing and obtenerNombreBD
    ''' gives an empty name.
    ''' </summary>
    Public Sub New()
        clasevariablesIniciales = New Utilidades.VariablesIniciales
        ObtenerDisco_Procesador(StrDisco, StrProcesador)
        AbroConexion()
        objConBD = New Utilidades.ConexionBD(bd)
        objRedimensionar = New Utilidades.Redimensionar(bd, StrDisco, StrProcesador)
        objcolor = New Utilidades.Colorear(bd, StrDisco, StrProcesador, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & "." & Me.GetType.ToString)
        discoProcesador = StrDisco & StrProcesador
        AbroConexionInformes()
        'Obtengo el nombre de la empresa
        nombreBDEmpresa = obtenerNombreBD()
        ' Language stays "esp" when datosusuario has no row or its ididioma is null.
        idioma = "esp"
        Dim DT As DataTableReader = objConBD.ConsultaBD_DataTableReader("select ididioma from datosusuario")
        If DT.Read Then
            idioma = IIf(IsDBNull(DT.Item("ididioma")), "esp", DT.Item("ididioma"))
        End If
        lanzarPrincipal()
    End Sub

    ''' <summary>
    ''' Only the first call builds the form with these arguments; while that window is open, later
    ''' calls just activate it and ignore the new arguments.
    ''' </summary>
    Public Shared ReadOnly Property Instance(ByVal conexion As OleDb.OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Utilidades.Redimensionar, ByVal idiomaTrad As String) As frmTestimonio
        Get
            If instancia Is Nothing Then
                instancia = New frmTestimonio(conexion, disco, proc, tamaño, idiomaTrad)
            Else
                instancia.Activate()
            End If
            Return instancia
        End Get
    End Property

    ''' <summary>
    ''' Calls InitializeComponent itself, so each constructor must call this once and only after
    ''' objcolor and objRedimensionar are assigned.
    ''' </summary>
    Public Sub lanzarPrincipal()
        ' Llamada necesaria al diseñador.
        InitializeComponent()
        'coloreo el formulario
        objcolor.ColorearFormulario(Me)

        objRedimensionar.ObtenerDimensiones(wAncho, wAlto)
        ' Scales the form from its designer size to the stored dimensions; afterwards wAncho and
        ' wAlto hold the real size.
        objRedimensionar.CambiarTamaño(Me, Me.Width, Me.Height, wAncho, wAlto, True)
        wAncho = Me.Width
        wAlto = Me.Height

        TraducirFormulario()
        colorTexto = objcolor.Obtenercolorletra
        ' Taken after ColorearFormulario so it reflects the applied colour scheme.
        colorBorde = cmd_Salir.FlatAppearance.BorderColor
    End Sub
    Private Sub TraducirFormulario()
        ' Spanish needs no pass; any other code creates Idiomas and translates the form's controls
        ' using bd.
        If idioma <> "esp" Then
            claseIdioma = New Utilidades.Idiomas
            claseIdioma.TraducirFormulario(bd, Me)
        End If
    End Sub

    Public Sub AbroConexionInformes()
        Dim cadenaInformes As String

        cadenaInformes = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source= " & clasevariablesIniciales.rutaBDPPal

        bdInformes = New OleDbConnection(cadenaInformes)
    End Sub
    Private Sub AbroConexion()

        Dim openDialog As New OpenFileDialog
        openDialog.Title = "Abrir archivo"
        openDialog.InitialDirectory = Application.StartupPath()
        openDialog.Filter = "Archivos de Datos (*.mdb)|*.mdb"
        openDialog.FilterIndex = 0
        openDialog.RestoreDirectory = True


        ' Any result other than OK leaves bd unassigned.
        If openDialog.ShowDialog() = DialogResult.OK Then
            Try
                Dim ruta As String = openDialog.FileName

                If ruta.Length > 0 Then

                    'si la longitud es > 0 entonces es que ha especificado un archivo,
                    Dim cadenaConexion As String
                    cadenaConexion = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source= " & ruta

                    bd = New OleDbConnection(cadenaConexion)
                    ' An open failure is shown by the Catch below, leaving bd assigned but not open.
                    bd.Open()

                End If
            Catch ex As Exception
                MessageBox.Show("Error al leer el archivo especificado: " & ex.Message)
            End Try
        Else
            Exit Sub
        End If
    End Sub

    Function obtenerNombreBD() As String

        Dim cad = ""
        If bd Is Nothing Then Return cad
        ' Takes the file name and keeps the text before the first ".mdb", which is case-sensitive.
        ' For example, "C:\x\Empresa1.mdb" gives "Empresa1", which is returned as "EMPRESA1".
        cad = Split(System.IO.Path.GetFileName(bd.DataSource), ".mdb")(0)
        ' The test runs on the whole connection string, lower-cased; when it matches and the
        ' connection names a database, bd.Database is used instead of the file name. A Jet file,
        ' such as "C:\BaseDatos\e.mdb", names none and keeps the file name.
        If (LCase(objConBD._conexion.ConnectionString).Contains("datos") = True Or LCase(objConBD._conexion.ConnectionString).Contains("base") = True) AndAlso bd.Database <> "" Then
            cad = bd.Database
        End If

        Return UCase(cad)
    End Function
    ''' <summary>
    ''' Opens and closes its own connection to the main database and reads only the first
    ''' DatosUsuario row. Both outputs are reset first, so an empty table yields two empty strings.
    ''' </summary>
    Public Sub ObtenerDisco_Procesador(ByRef disco As String, ByRef procesador As String)
        disco = ""
        procesador = ""
        Dim cadenaConexion As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source= " & clasevariablesIniciales.rutaBDPPal
        Dim bdPrincipal As New OleDbConnection(cadenaConexion)
        bdPrincipal.Open()
        Dim conPrincipal As New Utilidades.ConexionBD(bdPrincipal)
        Dim DT = conPrincipal.ConsultaBD_DataTableReader("SELECT * FROM DatosUsuario")
        If DT.Read Then
            disco = DT.Item("carpetacliente")
            procesador = DT.Item("procesador")
        End If
        bdPrincipal.Close()
    End Sub

    Private Sub txtConsulta_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtConsulta.TextChanged
        ' Live character count; the designer's MaxLength caps the text at 1000.
        lblCararac.Text = txtConsulta.Text.Length & ""
    End Sub

    Private Sub cmdEnviar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEnviar.Click
        ' Empty text never reaches EnviarConsulta; the user is warned and focus returns to the
        ' box.
        If txtConsulta.Text.Length = 0 Then
            MsgBox("", MsgBoxStyle.Exclamation)
            txtConsulta.Focus()
        Else
            EnviarConsulta()
        End If
    End Sub

    Private Sub txtConsulta_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtConsulta.GotFocus
        ' Late-bound on sender, so it works for any control wired to this handler.
        sender.BackColor = objcolor.ObtenerColor_Foco
    End Sub

    Private Sub txtConsulta_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtConsulta.LostFocus
        sender.BackColor = objcolor.ObtenercolorTextBox
    End Sub

    Private Sub cmd_Salir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Salir.Click
        Close()
    End Sub

    Private Sub frmTestimonio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        objConBD = New Utilidades.ConexionBD(bd)
        ' Placed after Label6 here, because Label6 is AutoSize and its width is only final after
        ' translation in lanzarPrincipal.
        lblNomempresa.Left = Label6.Left + Label6.Width
        Dim DT As DataTableReader = objConBD.ConsultaBD_DataTableReader("")
        If DT.Read Then
            lblNomempresa.Text = IIf(IsDBNull(DT.Item("")), ".", DT.Item(""))
        End If
        DT.Close()
        ' Panel4 was added to fr_cabecera before fr_botones, so it is on top; sharing the location
        ' makes the progress panel cover the button strip while it is visible.
        Panel4.Location = fr_botones.Location
    End Sub

    Private Sub frmTestimonio_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A closed form is disposed, so clearing the reference makes the next Instance call build
        ' a fresh form.
        instancia = Nothing
    End Sub

    Private Sub frmTestimonio_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtConsulta.Focus()
    End Sub

    ''' <summary>
    ''' The progress steps add to 100 (10 + 20 + 20 + 20 + 30), because every branch of the
    ''' destination choice adds its 20. This matches the ProgressBar's default Maximum of 100.
    ''' </summary>
    Private Sub EnviarConsulta()
        If HayConexion() Then
            Panel4.Visible = True
            progreso.Value = 0
            progreso.Value += 10
            Dim nombreEmpresa As String = ""
            Dim texto As String = ""
            Dim datoCliente As String = ""
            ' English name of the current Windows region, for example "Spain".
            Dim pais As String = Globalization.RegionInfo.CurrentRegion.EnglishName
            Dim tipoLicencia As String = ""
            Dim fechaCaducidad As String
            Dim autorizacion As String = ""
            If chkAutorizar.Checked = True Then autorizacion = ""

            Dim DT As DataTableReader = objConBD.ConsultaBD_DataTableReader("")
            If DT.Read Then
                nombreEmpresa = IIf(IsDBNull(DT.Item("")), ".", DT.Item(""))
            End If
            nombreEmpresa = nombreEmpresa.Replace("", "")
            ' FormD splits accented letters into a base letter plus a combining mark, for example
            ' "é" into "e" plus U+0301, before the regex replacement runs.
            nombreEmpresa = nombreEmpresa.Normalize(NormalizationForm.FormD)
            Dim expresion As New Regex("")
            nombreEmpresa = expresion.Replace(nombreEmpresa, "")

            DT = objConBD.ConsultaBD_DataTableReader("" & StrDisco & StrProcesador & "")
            If DT.Read Then
                datoCliente = DT.Item("")
            End If
            progreso.Value += 20

            texto = ""
            Dim utilidad As New Utilidades.Utilidades1(objConBD, StrDisco, StrProcesador, nombreBDEmpresa, Application.StartupPath)
            ' Codes 0 to 4 and 8 have their own case; any other value falls to Case Else.
            Dim tipoLic As Integer = utilidad.ObtenerTipoLic()
            Select Case tipoLic
                Case 0
                    tipoLicencia = ""
                Case 1
                    tipoLicencia = ""
                Case 2
                    tipoLicencia = ""
                Case 3
                    tipoLicencia = ""
                Case 4
                    tipoLicencia = ""
                Case 8
                    tipoLicencia = ""
                Case Else
                    tipoLicencia = ""
            End Select
            ' Code 0 skips the expiry lookup; other codes format the date with the current
            ' culture's short pattern.
            If tipoLic = 0 Then
                fechaCaducidad = ""
            Else
                fechaCaducidad = utilidad.ObtenerFechaCaducidad().ToShortDateString()
            End If

            Dim nombreBD As String = nombreBDEmpresa
            If nombreBDEmpresa = "" Then nombreBD = ""
            progreso.Value += 20

            Dim destino As String = ""
            If nombreBDEmpresa.Contains("") Then
                nombreBD = Replace(nombreBD, "", "")
                nombreBD = "" & nombreBD
                destino = ""
                progreso.Value += 20
            ElseIf nombreBDEmpresa.Contains("") Then
                destino = ""
                progreso.Value += 20
            Else
                progreso.Value += 20
            End If

            ' Each lookup returns 0 or an empty string when its query finds no row.
            Dim numeroRegistro As String = CStr(ObtenerNumeroRegistro())
            Dim datoProcesador As String = ObtenerDatoProcesador()
            Dim codigoEquipo As String = CStr(ObtenerCodigoEquipo())

            ' Now is converted with the current culture, so the timestamp format follows the
            ' user's regional settings.
            Dim cuerpo As String = "" & lblNomempresa.Text & "" & nombreBD & "" & nombreBD & "" & nombreEmpresa & "" & txtConsulta.Text & "" & CStr(Now) & "" & autorizacion & "" & datoCliente & "" & pais & "" & tipoLicencia & "" & StrDisco & "" & StrProcesador & "" & fechaCaducidad & "" & codigoEquipo & "" & numeroRegistro & "" & datoProcesador & ""

            Dim correo As New ServicioCorreos.EnviarCorreo(objConBD, nombreEmpresa, "" & nombreBD & "" & nombreEmpresa, cuerpo, destino, Nothing, "", "")
            correo.EnviarAsistencia()
            progreso.Value += 30
            Panel4.Visible = False
            ' After the mail is handed over, the progress panel hides and lblInfoNoDatos appears
            ' over the button strip.
            lblInfoNoDatos.Visible = True
        Else
            MsgBox("", MsgBoxStyle.Critical, "")
        End If
    End Sub

    Public Sub CrearArchivo(ByVal cadena As String)
    End Sub

    ''' <summary>
    ''' Val reads only the leading numeric part and CLng rounds it, so "123abc" gives 123 and
    ''' non-numeric text gives 0; no row also gives 0.
    ''' </summary>
    Friend Function ObtenerCodigoEquipo() As Long
        Dim DT As DataTableReader
        Dim valor As Long = 0
        DT = objConBD.ConsultaBD_DataTableReader("" & StrDisco & StrProcesador & "")
        If DT.Read Then
            valor = CLng(Val(DT.Item("")))
        End If
        DT.Close()
        Return valor
    End Function

    Friend Function ObtenerNumeroRegistro() As Long
        Dim valor As Long = 0
        Dim consulta As String = ""
        Dim condicion As String = ""
        Dim DT As DataTableReader = objConBD.ConsultaBD_DataTableReader(consulta & condicion)
        If DT.Read Then
            ' A null value or a missing row leaves the result at 0.
            If IsDBNull(DT.Item("")) = False Then valor = CLng(DT.Item(""))
        End If
        DT.Close()
        Return valor
    End Function

    Friend Function ObtenerDatoProcesador() As String
        Dim variables As New Utilidades.VariablesIniciales
        Dim procesador As String = ""
        Dim resultado As String = ""
        resultado = variables.localizarProcesador(procesador)
        Dim dato As String = ""
        ' Built from the local procesador after it was given to localizarProcesador, not from
        ' StrProcesador.
        Dim consulta As String = "" & StrDisco & procesador & ""
        Dim DT As DataTableReader = objConBD.ConsultaBD_DataTableReader(consulta)
        If DT.Read Then
            If IsDBNull(DT.Item("")) = False Then dato = CStr(DT.Item(""))
        End If
        DT.Close()
        Return dato
    End Function

    Private Function HayConexion() As Boolean
        Dim conectado As Boolean = False
        ' The ping, with a 1000 ms timeout, is tried only when a network adapter reports it is
        ' available; otherwise the result stays False.
        If My.Computer.Network.IsAvailable Then
            If My.Computer.Network.Ping("", 1000) Then
                conectado = True
            End If
        End If
        Return conectado
    End Function

    Private Sub ImagenTitulo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImagenTitulo.Click
        ' Clicking the title image reveals the executing assembly's name in the button strip.
        lblDll.Text = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        lblDll.Visible = True
    End Sub
End Class
