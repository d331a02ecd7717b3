' Prepares the accommodation form when it loads. The constructor stores the subject, user, client
' and permission values that Load and the query helpers read. Load first checks the user's
' permissions and, if the user is allowed, builds generated table layouts into six group boxes and
' sets their fonts. It then ensures a working folder exists, shows the current user's full name
' and fills the subject combo. cargar_asuntos and cargar_procesos_seleccion both return two-column
' tables named nombre and codigo, which is the shape the combo loader expects.
Partial Public Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    'Datos del asunto donde se crea el alojamiento
    Public _ruta_formacion As String = ""
    Public asunto_ As String = ""

    Public dt_original As DataTable = New DataTable
    Public dt_filtrar As DataTable = New DataTable
    Public dt_copy As DataTable = New DataTable

    ''' <summary>
    ''' InitializeComponent runs before the ids are stored, so the designer controls exist first;
    ''' Load later replaces the permission list passed in here with a fresh lookup.
    ''' </summary>
    Public Sub New(asunto As String, _auth_id As String, id_cliente As String, permisos_cptcn As ArrayList)

        InitializeComponent()

        asunto_ = asunto
        Me._auth_id = _auth_id
        id_cliente_ = id_cliente
        _permisos_cptcn = permisos_cptcn

    End Sub
    ''' <summary>
    ''' Leaves the subject, user and client fields at their defaults, so Load and the query helpers
    ''' run with whatever those fields already hold.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

    End Sub


    Private Sub Nuevo_Alojamiento_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' One query helper built from the current ids serves every lookup made during Load.
        Dim cCaptador As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim permiso = "Alojamientos"

        Dim form_inicio As New Panel_Inicio
        ' The permission list is fetched again for the user id, overriding any list given to the
        ' constructor.
        _permisos_cptcn = form_inicio.recuperar_permisos_cptcn(_auth_id)

        ' If "Alojamientos" is missing, the message is shown and the rest of Load is skipped: the
        ' group boxes stay empty and the combo is never filled, but the form itself still opens.
        If Not _permisos_cptcn.Contains(permiso) Then
            MsgBox("No tiene acceso a " & permiso)
            Return
        End If

        'Creamos la tabla para empleado
        Dim tlp_hoja As TableLayoutPanel = New TableLayoutPanel
        ' Each block below adds a generated layout to its group box, then sets Arial on the
        ' children of every GroupBox that ObtenerControles yields from that box; most blocks use
        ' size 10.
        tlp_hoja = anadir_tlp_empleado(3, 4)
        gb_empleado.Controls.Add(tlp_hoja)

        For Each control_ As Control In cCaptador.ObtenerControles(Of GroupBox)(gb_empleado)
            Dim gb As GroupBox = New GroupBox
            gb = DirectCast(control_, GroupBox)

            For Each ctrl As Control In gb.Controls
                ctrl.Font = New Font("arial", 10, FontStyle.Regular)
            Next
        Next

        'Creamos la tabla para hotel
        tlp_hoja = New TableLayoutPanel
        tlp_hoja = anadir_tlp_hoteles(3, 4)
        gb_hotel.Controls.Add(tlp_hoja)

        For Each control_ As Control In cCaptador.ObtenerControles(Of GroupBox)(gb_hotel)
            Dim gb As GroupBox = New GroupBox
            gb = DirectCast(control_, GroupBox)

            For Each ctrl As Control In gb.Controls
                ctrl.Font = New Font("arial", 10, FontStyle.Regular)
            Next
        Next

        'Creamos la tabla para transporte
        Dim tlp_hoja_transporte As TableLayoutPanel = New TableLayoutPanel
        tlp_hoja_transporte = anadir_tlp_transporte(5, 4)
        gb_transporte.Controls.Add(tlp_hoja_transporte)

        For Each control_ As Control In cCaptador.ObtenerControles(Of GroupBox)(gb_transporte)
            Dim gb As GroupBox = New GroupBox
            gb = DirectCast(control_, GroupBox)

            For Each ctrl As Control In gb.Controls
                ctrl.Font = New Font("arial", 10, FontStyle.Regular)
            Next
        Next

        Dim tlp_hoja_reserva As TableLayoutPanel = New TableLayoutPanel
        tlp_hoja_reserva = anadir_tlp_empleado_hotel(3, 2)
        gb_datos_reserva_hotel.Controls.Add(tlp_hoja_reserva)

        For Each control_ As Control In cCaptador.ObtenerControles(Of GroupBox)(gb_datos_reserva_hotel)
            Dim gb As GroupBox = New GroupBox
            gb = DirectCast(control_, GroupBox)

            For Each ctrl As Control In gb.Controls
                ctrl.Font = New Font("arial", 10, FontStyle.Regular)
            Next
        Next


        Dim tlp_hoja_reserva_reg As TableLayoutPanel = New TableLayoutPanel
        ' The regime and transport-detail blocks use size 8 instead of 10.
        tlp_hoja_reserva_reg = anadir_tlp_regimen_alojamiento(7, 6)
        gb_regimen_alojamiento.Controls.Add(tlp_hoja_reserva_reg)

        For Each control_ As Control In cCaptador.ObtenerControles(Of GroupBox)(gb_regimen_alojamiento)
            Dim gb As GroupBox = New GroupBox
            gb = DirectCast(control_, GroupBox)

            For Each ctrl As Control In gb.Controls
                ctrl.Font = New Font("arial", 8, FontStyle.Regular)
            Next
        Next

        Dim tlp_hoja_transp As TableLayoutPanel = New TableLayoutPanel
        tlp_hoja_transp = anadir_tlp_datos_transporte(6, 4)
        gb_datos_transporte.Controls.Add(tlp_hoja_transp)

        For Each control_ As Control In cCaptador.ObtenerControles(Of GroupBox)(gb_datos_transporte)
            Dim gb As GroupBox = New GroupBox
            gb = DirectCast(control_, GroupBox)

            For Each ctrl As Control In gb.Controls
                ctrl.Font = New Font("arial", 8, FontStyle.Regular)
            Next
        Next

        Dim tlp_hoja_observa As TableLayoutPanel = New TableLayoutPanel
        tlp_hoja_observa = anadir_tlp_observaciones_reserva(2, 3)
        gb_observaciones.Controls.Add(tlp_hoja_observa)

        For Each control_ As Control In cCaptador.ObtenerControles(Of GroupBox)(gb_observaciones)
            Dim gb As GroupBox = New GroupBox
            gb = DirectCast(control_, GroupBox)

            For Each ctrl As Control In gb.Controls
                ctrl.Font = New Font("arial", 10, FontStyle.Regular)
            Next
        Next


        ' The returned path ends in a backslash, so a file name can be appended directly.
        _ruta_formacion = crear_directorio("C:\Solvirel_SeleccionPersonal\Alojamientos")

        ' CInt throws if _auth_id is not numeric, and only the converted integer is joined into
        ' the query text.
        tb_gestionado_por.Text = cCaptador.consulta_string("SELECT nombre_completo FROM empleados WHERE cod_empleado = " & CInt(_auth_id), "nombre_completo")

        Dim dtAsuntos As DataTable = New DataTable
        dtAsuntos = cargar_asuntos(0)
        ' The aliases nombre and codigo from cargar_asuntos become the display and value columns
        ' here.
        cb_asunto = cCaptador.cargar_combobox(cb_asunto, dtAsuntos, "nombre", "codigo")

        AddHandler dtp_f_solicitud.MouseDown, AddressOf dtp_MouseDown

    End Sub

    Private Function crear_directorio(ruta As String) As String

        ' CreateDirectory also builds any missing parent folders, so the full path is created in a
        ' single call.
        If Not IO.Directory.Exists(ruta) Then
            IO.Directory.CreateDirectory(ruta)
        End If

        ' The trailing backslash lets callers append a file name directly, e.g.
        ' "C:\Solvirel_SeleccionPersonal\Alojamientos\" & name.
        Return ruta & "\"
    End Function

    Public Function cargar_asuntos(id_proceso_seleccion As Integer) As DataTable
        Dim cCaptador As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim dt As DataTable = New DataTable

        ' Everything after the double dash is a SQL comment, so with 0 no filter applies and every
        ' subject is returned.
        Dim consulta = "SELECT asunto AS nombre, id_asunto AS codigo FROM asuntos -- WHERE estado_asunto_libro ='Abierto' or estado_asunto_libro ='Gastos Delegación' or estado_asunto_libro='Gastos Generales'"

        ' Example: passing 12 keeps only subjects linked to selection process 12. The WHERE on p
        ' drops unmatched rows from the LEFT JOIN, and DISTINCT removes duplicates when one
        ' process has several contract rows.
        If id_proceso_seleccion <> 0 Then
            consulta = "SELECT DISTINCT a.asunto AS nombre, a.id_asunto AS codigo FROM asuntos as a 
LEFT JOIN cptcn_proceso_seleccion as p on p.id_asunto=a.id_asunto 
LEFT JOIN DodoM_contrato_cliente as c on c.id_proceso_seleccion=p.id_proceso_seleccion
WHERE p.id_proceso_seleccion = " & id_proceso_seleccion
        End If

        dt = cCaptador.consulta_datatable(consulta)

        Return dt
    End Function

    Public Function cargar_procesos_seleccion() As DataTable
        Dim cCaptador As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim dt As DataTable = New DataTable

        ' Returns only visible processes that are tied to a subject, using the same nombre and
        ' codigo aliases so the result can feed cargar_combobox.
        Dim consulta = "SELECT DISTINCT p.cod_proceso_seleccion AS nombre, p.id_proceso_seleccion AS codigo FROM cptcn_proceso_seleccion as p 
WHERE p.id_asunto IS NOT NULL and p.visible='1'"

        dt = cCaptador.consulta_datatable(consulta)

        Return dt
    End Function

End Class
