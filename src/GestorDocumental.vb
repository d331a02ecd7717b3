Imports MySqlConnector

''' <summary>
''' Documentos de un tipo de fichero (gestorDocumental_gestion_upload): los sube al servidor SFTP
''' con su fila de uploads y muestra el último de un empleado en el Visor, como hacen
''' Enviar_email.subir_documento y ver_documento para altas y bajas.
''' </summary>
Public Class GestorDocumental

    Private id_asunto_ As String
    Private _auth_id As String
    Private id_cliente_ As String
    Private tabla_upload As String = ""
    Private ruta As String = ""

    Sub New(asunto As String, auth As String, cliente As String, id_tipo_fichero As Integer)
        id_asunto_ = asunto
        _auth_id = auth
        id_cliente_ = cliente
        Dim consultas As New ConsultasCaptador(asunto, auth, cliente)
        Dim datos = consultas.consulta_id_documento(id_tipo_fichero)
        If datos.ContainsKey("tabla_upload") Then tabla_upload = datos("tabla_upload").ToString
        If datos.ContainsKey("id_ruta") Then
            Dim cnx As New Conexion
            Dim sentencia As New MySqlCommand("SELECT ruta FROM rutas WHERE id_ruta = @id_ruta", cnx.conexion)
            sentencia.Parameters.AddWithValue("@id_ruta", datos("id_ruta"))
            ruta = If(sentencia.ExecuteScalar(), "").ToString
            cnx.cerrarConexion()
        End If
        Me.id_tipo_fichero = id_tipo_fichero
    End Sub

    Private id_tipo_fichero As Integer

    'Devuelve el id_upload del fichero subido, o -1 si ya existía o no se pudo registrar
    Function subir_documento_solo_uploads(ruta_con_archivo As String) As Integer
        Dim clase_pdf As New Clase_VisorPDF(id_asunto_, _auth_id, id_cliente_)
        If clase_pdf.existe_upload(ruta_con_archivo) Then
            MsgBox("El documento ya existe. Proceso cancelado")
            Return -1
        End If
        Dim nombre_fichero As String = IO.Path.GetFileName(ruta_con_archivo)
        Dim id_upload As Integer = clase_pdf.registro_tabla_uploads(nombre_fichero, id_tipo_fichero, FileLen(ruta_con_archivo), clase_pdf.CreateMD5Sum(ruta_con_archivo))
        If id_upload <= 0 Then Return -1
        clase_pdf.Subir_archivo_sftp(IO.Path.GetFileNameWithoutExtension(nombre_fichero), IO.Path.GetExtension(nombre_fichero).TrimStart("."c), ruta, IO.Path.GetDirectoryName(ruta_con_archivo), id_upload)
        Return id_upload
    End Function

    'Muestra en el Visor el último documento de este tipo subido para el empleado
    Sub funcion_ver_documento(id_empleado As Integer, tipo As Integer)
        Dim id_upload As String = ""
        Dim cnx As New Conexion
        Dim sentencia As New MySqlCommand("SELECT id_upload FROM " & tabla_upload & " WHERE id_empleado = @id_empleado ORDER BY id_upload DESC LIMIT 1", cnx.conexion)
        sentencia.Parameters.AddWithValue("@id_empleado", id_empleado)
        If tabla_upload <> "" Then id_upload = If(sentencia.ExecuteScalar(), "").ToString
        cnx.cerrarConexion()
        If id_upload = "" Then
            MsgBox("No hay documentacion vinculada")
            Exit Sub
        End If
        Dim ventana_visor As New Visor
        ventana_visor._auth_id = _auth_id
        ventana_visor.id_asunto_ = id_asunto_
        ventana_visor.id_cliente_ = id_cliente_
        ventana_visor._id_upload = id_upload
        ventana_visor._directory_tipo = ruta
        ventana_visor.Show()
        ventana_visor.Focus()
    End Sub
End Class
