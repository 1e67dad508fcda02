' The helpers both forms build on: queries, start-up settings, sizing, colours, translation and
' the licence data that the support mail reports.
Imports System.Configuration

Namespace Global.Utilidades

    ''' <summary>
    ''' Runs the forms' queries on one connection. A query that fails, an empty text among them,
    ''' gives an empty reader, since the callers read on without catching.
    ''' </summary>
    Public Class ConexionBD
        Public _conexion As OleDb.OleDbConnection

        Public Sub New(ByVal conexion As OleDb.OleDbConnection)
            _conexion = conexion
        End Sub

        ''' <summary>Each value fills the next "?" of the SQL as a parameter.</summary>
        Public Function ConsultaBD_DataTableReader(ByVal sql As String, ByVal ParamArray valores() As Object) As DataTableReader
            Dim tabla As New DataTable
            Try
                If _conexion.State = ConnectionState.Closed Then _conexion.Open()
                Using cmd = _conexion.CreateCommand()
                    cmd.CommandText = sql
                    For Each valor In valores
                        Dim parametro = cmd.CreateParameter()
                        parametro.Value = valor
                        cmd.Parameters.Add(parametro)
                    Next
                    tabla.Load(cmd.ExecuteReader())
                End Using
            Catch ex As Exception
                tabla = New DataTable
            End Try
            Return tabla.CreateDataReader()
        End Function
    End Class

    Public Class VariablesIniciales
        ''' <summary>The main database: the host's rutaBDPPal setting, else BDPrincipal.mdb beside the application.</summary>
        Public rutaBDPPal As String = If(ConfigurationManager.AppSettings("rutaBDPPal"), IO.Path.Combine(Application.StartupPath, "BDPrincipal.mdb"))

        ''' <summary>
        ''' This machine's processor, as the LICENCIA and DatosUsuario rows store it: the system's
        ''' processor identifier, else the model name that Linux reports.
        ''' </summary>
        Public Function LocalizarProcesador(ByRef procesador As String) As String
            procesador = Environment.GetEnvironmentVariable("PROCESSOR_IDENTIFIER")
            If procesador Is Nothing AndAlso IO.File.Exists("/proc/cpuinfo") Then
                Dim modelo = Array.Find(IO.File.ReadAllLines("/proc/cpuinfo"), Function(l) l.StartsWith("model name"))
                procesador = If(modelo Is Nothing, "", modelo.Substring(modelo.IndexOf(":") + 1).Trim())
            End If
            Return procesador
        End Function
    End Class

    Public Class Redimensionar
        Private ReadOnly con As ConexionBD
        Private ReadOnly maquina As String

        Public Sub New(ByVal cn As OleDb.OleDbConnection, ByVal disco As String, ByVal proc As String)
            con = New ConexionBD(cn)
            maquina = disco & proc
        End Sub

        ''' <summary>The size stored for this machine; the screen's working area when none is.</summary>
        Public Sub ObtenerDimensiones(ByRef ancho As Double, ByRef alto As Double)
            ancho = Screen.PrimaryScreen.WorkingArea.Width
            alto = Screen.PrimaryScreen.WorkingArea.Height
            Dim rs = con.ConsultaBD_DataTableReader("SELECT Ancho, Alto FROM Dimensiones WHERE Disco = ?", maquina)
            If rs.Read Then
                ancho = rs("Ancho")
                alto = rs("Alto")
            End If
        End Sub

        ''' <summary>
        ''' Scales the form to the new size and every control by the same ratios; with cambiarFuente
        ''' the fonts too, by the smaller ratio. Children go first, so an inherited font is scaled once.
        ''' </summary>
        Public Sub CambiarTamaño(ByVal formulario As Control, ByVal anchoViejo As Double, ByVal altoViejo As Double, ByVal anchoNuevo As Double, ByVal altoNuevo As Double, ByVal cambiarFuente As Boolean)
            Dim rx = anchoNuevo / anchoViejo
            Dim ry = altoNuevo / altoViejo
            For Each hijo As Control In formulario.Controls
                Escalar(hijo, rx, ry, cambiarFuente)
            Next
            formulario.Size = New Size(CInt(anchoNuevo), CInt(altoNuevo))
            If cambiarFuente Then EscalarFuente(formulario, Math.Min(rx, ry))
        End Sub

        Private Sub Escalar(ByVal control As Control, ByVal rx As Double, ByVal ry As Double, ByVal cambiarFuente As Boolean)
            For Each hijo As Control In control.Controls
                Escalar(hijo, rx, ry, cambiarFuente)
            Next
            control.SetBounds(CInt(control.Left * rx), CInt(control.Top * ry), CInt(control.Width * rx), CInt(control.Height * ry))
            If cambiarFuente Then EscalarFuente(control, Math.Min(rx, ry))
        End Sub

        Private Sub EscalarFuente(ByVal control As Control, ByVal razon As Double)
            control.Font = New Font(control.Font.FontFamily, CSng(control.Font.Size * razon), control.Font.Style)
        End Sub
    End Class

    ''' <summary>
    ''' The colours stored in Colores for this machine and form (HTML codes or colour names); the
    ''' designer's dark scheme when no row exists.
    ''' </summary>
    Public Class Colorear
        Private fondo As Color = Color.FromArgb(45, 45, 48)
        Private letra As Color = Color.WhiteSmoke
        Private foco As Color = Color.FromArgb(0, 122, 204)
        Private cajaTexto As Color = Color.White
        Private borde As Color = Color.Gray

        Public Sub New(ByVal cn As OleDb.OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal clave As String)
            Dim rs = New ConexionBD(cn).ConsultaBD_DataTableReader("SELECT Fondo, Letra, Foco, CajaTexto, Borde FROM Colores WHERE Disco = ? AND Formulario = ?", disco & proc, clave)
            If rs.Read Then
                fondo = ColorTranslator.FromHtml(rs("Fondo"))
                letra = ColorTranslator.FromHtml(rs("Letra"))
                foco = ColorTranslator.FromHtml(rs("Foco"))
                cajaTexto = ColorTranslator.FromHtml(rs("CajaTexto"))
                borde = ColorTranslator.FromHtml(rs("Borde"))
            End If
        End Sub

        ''' <summary>Form background, text boxes' background, buttons' border and every other text colour.</summary>
        Public Sub ColorearFormulario(ByVal formulario As Control)
            formulario.BackColor = fondo
            formulario.ForeColor = letra
            ColorearControles(formulario)
        End Sub

        Private Sub ColorearControles(ByVal padre As Control)
            For Each control As Control In padre.Controls
                If TypeOf control Is TextBox Then
                    control.BackColor = cajaTexto
                Else
                    control.ForeColor = letra
                End If
                If TypeOf control Is Button Then CType(control, Button).FlatAppearance.BorderColor = borde
                ColorearControles(control)
            Next
        End Sub

        Public Function ObtenerColor_Foco() As Color
            Return foco
        End Function

        Public Function ObtenerColortextBox() As Color
            Return cajaTexto
        End Function

        Public Function Obtenercolorletra() As Color
            Return letra
        End Function
    End Class

    Public Class Idiomas
        ''' <summary>
        ''' Sets the Text of the form's controls to the Traducciones rows of this form in the
        ''' language that radioButones names.
        ''' </summary>
        Public Sub TraducirFormulario(ByVal cn As OleDb.OleDbConnection, ByVal formulario As Form)
            Dim rs = New ConexionBD(cn).ConsultaBD_DataTableReader("SELECT t.Control, t.Texto FROM Traducciones t INNER JOIN radioButones r ON t.Idioma = r.IdiomaTraductor WHERE t.Formulario = ?", formulario.Name)
            While rs.Read
                For Each control In formulario.Controls.Find(rs("Control"), True)
                    control.Text = rs("Texto")
                Next
            End While
        End Sub
    End Class

    ''' <summary>
    ''' The licence data of this machine's LICENCIA row, as the support mail reports it, and the
    ''' labels of that mail.
    ''' </summary>
    Public Class Utilidades1
        Public Const VERSION_RECIENTE As String = "Versión reciente"
        Public Const ANUAL As String = "Anual"
        Public Const PERPETUA As String = "Perpetua"
        Public Const SUSCRIPCION As String = "Suscripción"
        Public Const RENTING As String = "Renting"
        Public Const USUARIOS As String = "Por usuarios"
        Public Const PROV_CONTRATO As String = "Provisional por contrato"
        Public Const TIPO_DEMO As Integer = 0
        Public Const SIN_DEFINIR As String = "Sin definir"
        Public Const VERSION_A_COL As Long = 0
        Public Const PRODUCT_NAME_V2_GARROMEX As String = "GARROMEXV2"
        Public Const PRODUCT_NAME_GARROMEX2 As String = "GARROMEX2"
        Public Const PRODUCT_NAME_V2_GARROMEX_RENOVLIC As String = "GARROMEXV2 RENOVACION LICENCIA "
        Public Const PRODUCT_NAME_GESTIN As String = "GESTIN"
        Public Const EMPRESA As String = "Empresa: "
        Public Const DE As String = "De: "
        Public Const PARA As String = "Para: "
        Public Const ASUNTO As String = "Asunto: "
        Public Const CONSULTA As String = "Consulta: "
        Public Const FECHA As String = "Fecha: "
        Public Const USERX As String = "Usuario: "
        Public Const TLF As String = "Teléfono: "
        Public Const PAIS As String = "País: "
        Public Const TIPOLICENCIA As String = "Tipo de licencia: "
        Public Const DISCO As String = "Disco: "
        Public Const PROCPROCESADOR As String = "Procesador: "
        Public Const FECHACADUCIDAD As String = "Fecha de caducidad: "
        Public Const NUMERODEUSUARIOS As String = "Número de usuarios: "
        Public Const ID As String = "Id: "
        Public Const PROCESADOR As String = "Nombre del procesador: "
        Public Const ASUNTOAS As String = "Asistencia "
        Public Const ASUSRORCON As String = "Consulta"
        Public Const ASUSRORAVE As String = "Avería"
        Public Const ERROR_INTERNETCONN As String = "No hay conexión a Internet. Compruebe la conexión e inténtelo de nuevo."

        Private ReadOnly con As ConexionBD
        Private ReadOnly maquina As String

        Public Sub New(ByVal con As ConexionBD, ByVal disco As String, ByVal proc As String, ByVal nombreBD As String, ByVal rutaAplicacion As String)
            Me.con = con
            maquina = disco & proc
        End Sub

        ''' <summary>The licence type code; TIPO_DEMO when the machine has no row.</summary>
        Public Function ObtenerTipoLic() As Integer
            Dim rs = con.ConsultaBD_DataTableReader("SELECT TipoLicencia FROM LICENCIA WHERE Disco = ?", maquina)
            Return If(rs.Read, CInt(rs("TipoLicencia")), TIPO_DEMO)
        End Function

        ''' <summary>The expiry date; the empty date when the machine has no row.</summary>
        Public Function ObtenerFechaCaducidad() As Date
            Dim rs = con.ConsultaBD_DataTableReader("SELECT FechaCaducidad FROM LICENCIA WHERE Disco = ?", maquina)
            Return If(rs.Read, CDate(rs("FechaCaducidad")), Nothing)
        End Function
    End Class

End Namespace
