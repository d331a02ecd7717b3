Imports MySqlConnector
Imports System.Configuration

<Assembly: TestFramework("SeleccionPersonal.Tests.Arranque", "SeleccionPersonal.Tests")>

''' <summary>
''' Antes de las pruebas: los ajustes del programa (servidores y claves) desde su app.config, que es
''' el de este ensamblado; el proveedor de ajustes de Mono no lo lee fuera del ejecutable de entrada
''' (aquí el runner).
''' </summary>
Public Class Arranque
    Inherits Sdk.XunitTestFramework

    Public Sub New(sink As Abstractions.IMessageSink)
        MyBase.New(sink)
        Dim ajustes = CType(GetType(Conexion).Assembly.GetType("SeleccionPersonal.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        Dim seccion = CType(ConfigurationManager.GetSection("applicationSettings/SeleccionPersonal.My.MySettings"), ClientSettingsSection)
        Dim poner = Sub()
                        For Each ajuste As SettingElement In seccion.Settings
                            ajustes(ajuste.Name) = ajuste.Value.ValueXml.InnerText
                        Next
                    End Sub
        poner()
        ' Panel_Inicio vuelve a leerlos (My.Settings.Reload) tras guardar el usuario
        AddHandler ajustes.SettingsLoaded, Sub() poner()
    End Sub
End Class

''' <summary>Ayudas de las pruebas: consultas directas a la base de datos y cierre de los mensajes modales.</summary>
Public Module Ayudas

    Public Const DEMO As Integer = 1

    Public Function Consulta(sql As String, Optional puerto As Integer = 23306) As DataTable
        Using cn As New MySqlConnection("server=127.0.0.1;port=" & puerto & ";database=intranet;user id=app.usuario;password=<DB_PASSWORD>;SslMode=none;Allow User Variables=True")
            cn.Open()
            Dim dt As New DataTable
            Using da As New MySqlDataAdapter(sql, cn)
                da.Fill(dt)
            End Using
            Return dt
        End Using
    End Function

    Public Function Escalar(sql As String, Optional puerto As Integer = 23306) As Object
        Dim dt = Consulta(sql, puerto)
        Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0)(0))
    End Function

    ''' <summary>
    ''' Ejecuta la acción mientras un temporizador entrega a atender cada ventana modal abierta
    ''' (cada modal tiene su propio bucle de mensajes, en el que el temporizador sigue).
    ''' </summary>
    Public Sub Atendiendo(accion As Action, atender As Action(Of Form))
        Dim reloj As New Timer With {.Interval = 150}
        AddHandler reloj.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                       If f.Modal Then atender(f)
                                   Next
                               End Sub
        reloj.Start()
        Try
            accion()
            Application.DoEvents()
        Finally
            reloj.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' Ejecuta la acción contestando cada ventana modal que abra (MsgBox, MessageBox, InputBox)
    ''' con Aceptar o, si se da, con la respuesta indicada; devuelve los textos que mostraron.
    ''' </summary>
    Public Function Contestando(accion As Action, Optional respuestas As Queue(Of String) = Nothing) As List(Of String)
        Dim textos As New List(Of String)
        Atendiendo(accion, Sub(f As Form)
            textos.Add(TextoDe(f))
            Dim caja = f.Controls.OfType(Of TextBox).FirstOrDefault
            If caja IsNot Nothing AndAlso respuestas IsNot Nothing AndAlso respuestas.Count > 0 Then caja.Text = respuestas.Dequeue()
            f.DialogResult = If(f.AcceptButton IsNot Nothing, f.AcceptButton.DialogResult, DialogResult.OK)
            If f.DialogResult = DialogResult.None Then f.DialogResult = DialogResult.OK
        End Sub)
        Return textos
    End Function

    ''' <summary>
    ''' Como Contestando, pero a las preguntas Sí/No(/Cancelar) del MsgBox responde Sí; devuelve los
    ''' textos mostrados.
    ''' </summary>
    Public Function ContestandoSi(accion As Action) As List(Of String)
        Dim textos As New List(Of String)
        Dim banderas = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Atendiendo(accion, Sub(f As Form)
            Dim texto = f.GetType().GetField("msgbox_text", banderas)
            Dim botones = f.GetType().GetField("msgbox_buttons", banderas)
            textos.Add(f.Text & ": " & If(texto Is Nothing, "", CStr(texto.GetValue(f))))
            Dim pregunta = botones IsNot Nothing AndAlso {MessageBoxButtons.YesNo, MessageBoxButtons.YesNoCancel}.Contains(CType(botones.GetValue(f), MessageBoxButtons))
            f.DialogResult = If(pregunta, DialogResult.Yes, DialogResult.OK)
        End Sub)
        Return textos
    End Function

    ''' <summary>Opción del menú de documentos del botón de un tipo de fichero (Altas, Bajas), como la crea rightbutton_menu_documentos.</summary>
    Public Function Opcion(f As Form, texto As String, manejador As String, id_tipo_fichero As Integer, Optional fichero As String = "") As List(Of String)
        Dim menu As New ContextMenuStrip()
        Dim item As New ToolStripMenuItem With {.Text = texto, .Tag = id_tipo_fichero}
        menu.Items.Add(item)
        menu.Show(f, New Point(0, 0))
        Dim metodo = f.GetType().GetMethod(manejador, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Try
            Return EligiendoFichero(Sub() metodo.Invoke(f, {item, EventArgs.Empty}), fichero)
        Finally
            menu.Close()
        End Try
    End Function

    ''' <summary>
    ''' Ejecuta la acción contestando el OpenFileDialog de Mono (un Form modal con la caja del
    ''' nombre y Abrir como AcceptButton) con el fichero dado, y los mensajes con Aceptar.
    ''' </summary>
    Public Function EligiendoFichero(accion As Action, fichero As String) As List(Of String)
        Dim textos As New List(Of String)
        Atendiendo(accion, Sub(f As Form)
            Dim caja = ControlesDe(Of ComboBox)(f).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.GetType() Is GetType(ComboBox))
            If caja IsNot Nothing AndAlso f.AcceptButton IsNot Nothing Then
                caja.Text = fichero
                CType(f.AcceptButton, Button).PerformClick()
            Else
                Dim campo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                textos.Add(If(campo IsNot Nothing, CStr(campo.GetValue(f)), f.Text))
                f.DialogResult = DialogResult.OK
            End If
        End Sub)
        Return textos
    End Function

    Private Function TextoDe(f As Form) As String
        Dim campo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim texto As String = If(campo IsNot Nothing, CStr(campo.GetValue(f)), "")
        For Each c As Control In f.Controls
            If TypeOf c Is Label Then texto &= " " & c.Text
        Next
        Return f.Text & ": " & texto
    End Function

    Public Function Ventana(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).LastOrDefault
    End Function

    Public Sub CerrarVentanas()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            f.Dispose()
        Next
    End Sub
End Module

Public Module Controles
    Public Function ControlesDe(Of T As Control)(contenedor As Control) As List(Of T)
        Dim lista As New List(Of T)
        For Each c As Control In contenedor.Controls
            If TypeOf c Is T Then lista.Add(c)
            lista.AddRange(ControlesDe(Of T)(c))
        Next
        Return lista
    End Function
End Module
