Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Threading

Public Class Form1

    Private Sub btnCrearBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCrearBase.Click
        '**********************************************
        ' Cadena para conectarse al servidor
        '**********************************************

        LabelInfo.Text = "Creando la base de datos..."
        ' The handler blocks the UI thread until it finishes, so the label is repainted now or the
        ' text would not show until the end.
        LabelInfo.Refresh()

        'declaramos variables para la conexion y demás
        Dim ConexionSQL As SqlConnection
        Dim cadenaSQL As String
        Dim objComando As SqlCommand
        
        Dim cadenaConexion As String
        
        'preparamos la conexion
        cadenaConexion = New SqlConnectionStringBuilder With {.DataSource = cboInstancias.Text, _
                     .InitialCatalog = dbMaster.Text, _
                     .PersistSecurityInfo = True, .UserID = _
                     Usuario.Text, .Password = Contrasena.Text, _
                     .ConnectTimeout = 30}.ConnectionString

        'inicializamos
        ConexionSQL = New SqlConnection(cadenaConexion)

        Try
            ' Open fails on bad credentials, an unknown instance or after the 30 second timeout;
            ' the message is shown and nothing else runs.
            ConexionSQL.Open()
        Catch ex As Exception
            LabelInfo.Text = "Error al conectarse a la base de datos"
            MessageBox.Show(ex.Message, "Error al conectarse a la base", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The connection never opened, so there is nothing to close here.
            Exit Sub
        End Try

        'Preparamos la cadena que va a crear la bd
        '-----------------------------------------
        cadenaSQL = "CREATE DATABASE [" & txtBase.Text.Replace("]", "]]") & "]"

        'ejecutamos
        objComando = New SqlCommand(cadenaSQL, ConexionSQL)
        ' The name is wrapped in brackets with each "]" doubled, so "a]b" becomes [a]]b] and is
        ' read as one identifier.
        Try
            objComando.ExecuteNonQuery()
            LabelInfo.Text = "Base de datos creada correctamente"
        Catch ex As Exception
            LabelInfo.Text = "Error al crear la base de datos"
            MessageBox.Show(ex.Message, "Error al crear la base", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs whether the CREATE succeeded or failed, so the connection is never left open.
            If ConexionSQL.State = ConnectionState.Open Then ConexionSQL.Close()
        End Try
        LabelInfo.Refresh()
    End Sub

    '****************************************************************
    'Función:       InstanciasInstaladas()
    'Descripción:   Devuelve un vector con el nombre de las Instancias
    '               instaladas en la máquina local
    '****************************************************************
    Private Function instanciasInstaladas() As String()
        'Leemos la clave de registro
        Dim regKey As Microsoft.Win32.RegistryKey
        'Componemos el vector de instancias
        Dim instancias() As String
        regKey = Microsoft.Win32.Registry.LocalMachine. _
          OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server", False)
        ' The key is absent when SQL Server is not installed locally; an empty array leaves the
        ' combo with no items.
        If regKey Is Nothing Then Return New String() {}
        instancias = regKey.GetValue("InstalledInstances", New String() {})
        regKey.Close()
        'Devolvemos
        Return instancias
    End Function

    ' cargamos el combo con las diferentes instancias
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'recorremos el vector con las instancias y las añadimos al combo
        '---------------------------------------------------------------
        'mostramos un mensaje y visualizamos el formulario antes de empezar
        LabelInfo.Text = "Cargando las instancias..."
        ' Shows the form before the registry read so the loading message is visible.
        Show()


        Dim vInstancias() As String

        vInstancias = instanciasInstaladas()

        For Each Instancia As String In vInstancias

            ' MSSQLSERVER is the default instance and is reached without a suffix; named ones
            ' become e.g. "(local)\SQLEXPRESS".
            If Instancia = "MSSQLSERVER" Then
                cboInstancias.Items.Add("(local)")
            Else
                cboInstancias.Items.Add("(local)\" & Instancia)
            End If

        Next
        ' Set even when no instance was found, so a default server is always filled in.
        cboInstancias.Text = "(local)"

        LabelInfo.Text = "Indica la base de datos a crear y selecciona la instancia"


    End Sub

    Private busqueda As Thread

    '*********************************
    '* Carga de Instancias Disponibles
    '*********************************
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '* Busca las instancias disponibles
        '* lanzando un proceso que las busca y así
        '* no se queda bloqueado el Form 
        '**********************************
        ' A search still running would clear and fill the combo alongside a second one.
        If busqueda IsNot Nothing AndAlso busqueda.IsAlive Then Exit Sub
        Dim thread As New Thread(New ParameterizedThreadStart(AddressOf CargaInstancias))
        ' GetDataSources blocks while waiting for network replies, so it runs off the UI thread.
        ' In the background it ends with the program when the window closes, before it Invokes the closed form.
        thread.IsBackground = True
        busqueda = thread
        thread.Start(cboInstancias)
    End Sub


    ''' <summary>
    ''' Signatures must match AddItemToList and LimpiaTCombo for Invoke to call them.
    ''' </summary>
    Delegate Sub AddItemCallBack(ByVal Item As String)
    Delegate Sub LimpiaCombo()


    Public Sub CargaInstancias(ByVal Combo As Object)
        '**************************************************
        '* Sintaxis:    CargaInstancias()
        '* Descripcion: Llena el TComboBox con los nombres
        '*              de las instancias disponibles
        '**************************************************
        Dim dt As DataTable
        Dim i As Integer
        Dim instance As SqlDataSourceEnumerator = SqlDataSourceEnumerator.Instance
        dt = instance.GetDataSources
        LimpiaTCombo()

        'SI hay datos muestra en un mensaje
        If (dt.Rows.Count > 0) Then
            For i = 0 To dt.Rows.Count - 1
                If Me.InvokeRequired Then
                    AddItemToList(dt.Rows(i)("ServerName").ToString())
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Invoke re-enters this method on the UI thread and blocks the worker until the item is added.
    ''' </summary>
    Public Sub AddItemToList(ByVal Item As String)
        '****
        '* Método que agrega un item en TCombo desde un Thread
        '* Este hilo no puede acceder de modo directo a los objetos del Form
        '****
        If Me.cboInstancias.InvokeRequired Then
            Dim Itm As New AddItemCallBack(AddressOf AddItemToList)
            Me.Invoke(Itm, New Object() {Item})
        Else
            Me.cboInstancias.Items.Add(Item)
        End If

    End Sub

    Public Sub LimpiaTCombo()
        '****
        '* Método que Limpia al TCombo desde un Thread
        '****
        If Me.cboInstancias.InvokeRequired Then
            Dim Itm As New LimpiaCombo(AddressOf LimpiaTCombo)
            Me.Invoke(Itm)
        Else
            Me.cboInstancias.Items.Clear()
        End If

    End Sub

    Private Sub btnSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        Me.Close()
    End Sub
End Class
