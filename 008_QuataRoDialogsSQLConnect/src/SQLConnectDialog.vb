' A Windows Forms dialog that gathers SQL Server connection settings, lists servers and databases
' on background threads, and can open a test connection before closing with OK. Each background
' job is a new Thread stored in CurrentThread before it starts. A worker applies its result to the
' form only if it is still the CurrentThread, so clearing that field (Cancel, closing) makes late
' results be ignored. Callers set ConnectionInfo and the option properties before showing the
' dialog. Load copies them into the controls, and a connect attempt writes the builder made from
' the controls back to ConnectionInfo.
Imports System.Threading

''' <summary>
''' Diálogo para conexão com os servidores SQL Server e execução de testes
''' </summary>
Public Class SQLConnectDialog

    ''' <summary>
    ''' Se verdadeiro, tenta conectar ao servidor antes de fechar o diálogo
    ''' </summary>
    Private pTryConnect As Boolean = True

    ''' <summary>
    ''' Se pTryConnect estiver verdadeiro, usa a conexão com o provider OLEDB, para compatibilidade com sistemas mais antigos
    ''' </summary>
    Private pConnectAsOLEDB As Boolean = False

    ''' <summary>
    ''' O valor para Database deve permanecer fixo, ex.: durante a criação de uma nova base de dados
    ''' </summary>
    Private pFixedDatabaseName As Boolean = False

    Private pLocalOnly As Boolean = False

    ''' <summary>
    ''' Desconecta a instância criada nos testes de conexão
    ''' </summary>
    Private pDisposeConnection As Boolean = True

    ''' <summary>
    ''' When true, Load hides the save-password checkbox; RememberPassword is still read from that
    ''' checkbox on connect.
    ''' </summary>
    Private pNoRememberPassword As Boolean = False

#Region "Threading"

    ''' <summary>
    ''' Armazena a linha de execução utilizada no momento
    ''' </summary>
    Private CurrentThread As Thread

    ''' <summary>
    ''' Nome da thread para busca de servidores SQL
    ''' </summary>
    Private Const ThreadNameServer As String = "server"

    ''' <summary>
    ''' Nome da thread para busca de database
    ''' </summary>
    Private Const ThreadNameDatabase As String = "database"

    ''' <summary>
    ''' Nome da thread para conexão com o database
    ''' </summary>
    Private Const ThreadNameConnect As String = "connect"

#End Region

#Region "Propriedades"

    ''' <summary>
    ''' Parâmetros de conexão
    ''' </summary>
    Public Property ConnectionInfo As New SqlClient.SqlConnectionStringBuilder

    ''' <summary>
    ''' Se verdadeiro, lembra a senha
    ''' </summary>
    Public Property RememberPassword As Boolean

    ''' <summary>
    ''' Conexão ativa
    ''' </summary>
    Public Property ActiveConnection As SqlClient.SqlConnection

    ''' <summary>
    ''' Propriedade auxiliar relacionado com ActiveConnection para nao causar problemas em sistemas mais antigo e para
    ''' aceitar a implementação de conexão OLEDB
    ''' </summary>
    Public Property ActiveConnectionOLEDB As OleDb.OleDbConnection

    ''' <summary>
    ''' Define a forma de auto completar para o nome do servidor SQL
    ''' </summary>
    Public Property ServerAutoComplete As AutoCompleteSource

    ''' <summary>
    ''' Define a forma de auto completar para o nome do Database
    ''' </summary>
    Public Property DatabaseAutoComplete As AutoCompleteSource

    Public Property LocalOnly As Boolean
        Get
            Return pLocalOnly
        End Get
        Set(ByVal value As Boolean)
            pLocalOnly = value
        End Set
    End Property

    ''' <summary>
    ''' When false, a connect click accepts the entered values and closes with OK without opening
    ''' any connection.
    ''' </summary>
    Public Property TryConnect As Boolean
        Get
            Return pTryConnect
        End Get
        Set(ByVal value As Boolean)
            pTryConnect = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses the OLE DB path in SQLConnectWorkerDoWork; it only has an effect while TryConnect is
    ''' true.
    ''' </summary>
    Public Property ConnectAsOLEDB As Boolean
        Get
            Return pConnectAsOLEDB
        End Get
        Set(ByVal value As Boolean)
            pConnectAsOLEDB = value
        End Set
    End Property

    ''' <summary>
    ''' When true, the database combo stays disabled even when the other controls are enabled.
    ''' </summary>
    Public Property FixedDatabaseName As Boolean
        Get
            Return pFixedDatabaseName
        End Get
        Set(ByVal value As Boolean)
            pFixedDatabaseName = value
        End Set
    End Property

    Public Property NoRememberPassword As Boolean
        Get
            Return pNoRememberPassword
        End Get
        Set(ByVal value As Boolean)
            pNoRememberPassword = value
        End Set
    End Property

    ''' <summary>
    ''' Se verdadeiro, tenta conectar logo que o diálogo é exibido
    ''' </summary>
    Public Property TryAutoConnect As Boolean

    ''' <summary>
    ''' When true, the test connection is closed right after the attempt, but ActiveConnection or
    ''' ActiveConnectionOLEDB still refers to that now closed object.
    ''' </summary>
    Public Property DisposeConnection As Boolean
        Get
            Return pDisposeConnection
        End Get
        Set(ByVal value As Boolean)
            pDisposeConnection = value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Ativa e desativa os controles do formulário.
    ''' É executado em um método Invoke possibilitando a execução de threads.
    ''' </summary>
    Private Sub SetControlsEnabledA(ByVal state As Boolean, Optional ByVal StatusText As String = "")
        Me.cmbSQLServer.Enabled = state
        Me.cmbDatabaseName.Enabled = If(pFixedDatabaseName = False, state, False)
        Me.cmbAuthentication.Enabled = state
        ' Must run after the authentication combo's Enabled changes, because the handler also
        ' disables the credentials panel while the combo is disabled.
        Me.cmbAuthentication_SelectedIndexChanged(Nothing, Nothing)
        Me.cmdConnect.Enabled = state
        ' The progress image and status label show only while the form is busy (state False).
        Me.picProgress.Visible = Not state
        Me.lblStatus.Visible = Not state
        Me.lblStatus.Text = StatusText
    End Sub

    ''' <summary>
    ''' Ativa e desativa os controles do formulário
    ''' </summary>
    Private Sub SetControlsEnabled(ByVal state As Boolean, Optional ByVal StatusText As String = "")
        Try
            ' Invoke is synchronous, so a worker waits until the UI thread has applied the change;
            ' any exception, such as one from a form that is already closing, is swallowed.
            If Me.InvokeRequired Then
                Me.Invoke(Sub() SetControlsEnabledA(state, StatusText))
            Else
                SetControlsEnabledA(state, StatusText)
            End If
        Catch
            'Suprime exceções
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fresh builder from the current control values so a worker thread gets a snapshot
    ''' and never reads controls itself. The first authentication item means integrated security.
    ''' With IncludeDatabase False the catalog is left empty, as used when listing databases.
    ''' </summary>
    Private Function GetConnectionInfo(Optional ByVal IncludeDatabase As Boolean = True) As SqlClient.SqlConnectionStringBuilder
        Dim ConnectionInfo = New SqlClient.SqlConnectionStringBuilder
        ConnectionInfo.DataSource = Me.cmbSQLServer.Text
        ConnectionInfo.IntegratedSecurity = Me.cmbAuthentication.SelectedIndex = 0
        ConnectionInfo.UserID = Me.txtLogin.Text
        ConnectionInfo.Password = Me.txtPassword.Text
        ConnectionInfo.InitialCatalog = If(IncludeDatabase, Me.cmbDatabaseName.Text, "")
        ConnectionInfo.AsynchronousProcessing = True
        Return ConnectionInfo
    End Function

    Private Sub cmbSQLServer_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles cmbSQLServer.DropDown
        ' An empty list means no search has run yet; the placeholder added below makes the count
        ' non-zero, so further drop-downs do not start a second search.
        If cmbSQLServer.Items.Count = 0 Then
            ' Deferred with BeginInvoke so the list is closed after the DropDown event finishes,
            ' keeping the placeholder hidden while the search runs.
            Me.BeginInvoke(Sub() cmbSQLServer.DroppedDown = False)
            cmbSQLServer.Items.Add(My.Resources.SQLConnect.BROWSE)

            SetControlsEnabled(False, My.Resources.SQLConnect.BROWSE)

            Dim workerThread As New Thread(AddressOf SQLServersListWorkerDoWork)
            workerThread.Name = ThreadNameServer
            ' Stored before Start so the worker's identity check at its end already sees itself as
            ' current.
            CurrentThread = workerThread
            workerThread.Start()
        End If
    End Sub

    Private Sub SQLServersListWorkerDoWork()
        Dim list As Object
        Dim errorMessage As String = Nothing
        Try
            ' The result is typed Object; only a List(Of String) adds server names, any other
            ' non-null value leaves just the blank item.
            list = SQLConnectionHelper.EnumerateServers(True)
        Catch ex As Exception
            list = Nothing
            errorMessage = ex.Message
        End Try

        ' If Cancel, closing or another job replaced CurrentThread, the result is dropped and this
        ' worker leaves the controls alone.
        If CurrentThread Is Thread.CurrentThread Then
            Me.Invoke(Sub()
                          If Not list Is Nothing Then
                              cmbSQLServer.Items.Clear()
                              cmbSQLServer.Items.Add("") 'Adiciona um item em branco
                              If TypeOf list Is List(Of String) Then
                                  cmbSQLServer.Items.AddRange(DirectCast(list, List(Of String)).ToArray)
                              End If
                              cmbSQLServer.DroppedDown = True
                          Else
                              ' Clearing the items on failure lets the next drop-down try the
                              ' search again.
                              cmbSQLServer.Items.Clear()
                              MessageBox.Show(errorMessage, My.Resources.SQLConnect.ErrorCaption)
                          End If
                      End Sub)
            ' Called from the worker thread, so SetControlsEnabled marshals it through Invoke.
            SetControlsEnabled(True)
            CurrentThread = Nothing
        End If
    End Sub

    Private Sub SQLConnectDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' cmdCancel_Click sets None when it aborts a running job, and the button click still
        ' triggers a close; this cancels that close once and restores Cancel so the next click
        ' closes the dialog.
        If Me.cmdCancel.DialogResult = Windows.Forms.DialogResult.None Then
            e.Cancel = True
            Me.cmdCancel.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        ' Any worker still running will now fail its identity check and discard its result.
        CurrentThread = Nothing
    End Sub

    Private Sub frmSQLConnect_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Any failing assignment below is skipped and the rest still run.
        On Error Resume Next
        ' Mirrors GetConnectionInfo: integrated security maps to item 0, SQL authentication to
        ' item 1.
        Me.cmbAuthentication.SelectedIndex = If(ConnectionInfo.IntegratedSecurity, 0, 1)
        Me.cmbSQLServer.Text = ConnectionInfo.DataSource
        Me.cmbDatabaseName.Text = ConnectionInfo.InitialCatalog
        Me.txtLogin.Text = ConnectionInfo.UserID
        Me.txtPassword.Text = ConnectionInfo.Password
        Me.chkSavePassword.Checked = RememberPassword
        Me.cmbSQLServer.AutoCompleteSource = ServerAutoComplete
        Me.cmbDatabaseName.AutoCompleteSource = Me.DatabaseAutoComplete
        Me.chkSavePassword.Visible = Not pNoRememberPassword
        ' Clears any connection kept from an earlier showing of the same dialog instance.
        ActiveConnection = Nothing
        SetControlsEnabled(True)

        Me.txtLogin.SelectAll()
        Me.txtPassword.SelectAll()
        Me.cmbSQLServer.SelectAll()

        ' Deferred so the connect attempt starts after Load returns and the form can be shown.
        If TryAutoConnect Then Me.BeginInvoke(Sub() cmdConnect_Click(Nothing, Nothing))
    End Sub

    ''' <summary>
    ''' Ativa o controle de credenciais somente se Authentication = SQL Server Auth.
    ''' </summary>
    Private Sub cmbAuthentication_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbAuthentication.SelectedIndexChanged
        ' Credentials stay disabled for integrated security (item 0) and while the form is busy
        ' with a background job.
        If (Me.cmbAuthentication.SelectedIndex = 0) OrElse (Me.cmbAuthentication.Enabled = False) Then
            Me.pnlCredentials.Enabled = False
        Else
            Me.pnlCredentials.Enabled = True
        End If
    End Sub

    Private Sub cmbDatabaseName_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles cmbDatabaseName.DropDown
        If cmbDatabaseName.Items.Count = 0 Then
            cmbDatabaseName.Items.Add(My.Resources.SQLConnect.BROWSE)

            ' No status text is passed, so the status label is shown empty during the database
            ' search.
            SetControlsEnabled(False)

            Dim workerThread As New Thread(AddressOf SQLDatabasesListWorkerDoWork)
            workerThread.Name = ThreadNameDatabase
            CurrentThread = workerThread
            ' Database enumeration runs on a connection without an initial catalog.
            workerThread.Start(GetConnectionInfo(False))
        End If
    End Sub

    Private Sub SQLDatabasesListWorkerDoWork(ByVal param As Object)
        Dim ConnectionInfo = DirectCast(param, SqlClient.SqlConnectionStringBuilder)
        Dim myConnection As New SqlClient.SqlConnection(ConnectionInfo.ConnectionString)
        Dim list As List(Of String)
        Dim errorMessage As String = Nothing

        Try
            myConnection.Open()
            ' The list is read while the connection is open; Finally disposes it whether or not
            ' opening or enumeration failed.
            list = SQLConnectionHelper.EnumerateDatabases(myConnection)
            myConnection.Close()
        Catch ex As Exception
            list = Nothing
            errorMessage = ex.Message
        Finally
            myConnection.Dispose()
        End Try

        If CurrentThread Is Thread.CurrentThread Then
            Me.Invoke(Sub()
                          ' The list is applied only while SQLConnectWorker reports no pending
                          ' cancellation; otherwise the placeholder item stays in the combo.
                          If TypeOf list Is List(Of String) AndAlso Me.SQLConnectWorker.CancellationPending = False Then
                              cmbDatabaseName.Items.Clear()
                              cmbDatabaseName.Items.AddRange(list.ToArray)
                          ElseIf list Is Nothing Then
                              cmbDatabaseName.Items.Clear()
                              ' The message combines the server name with the exception text
                              ' caught above.
                              MessageBox.Show(String.Format(My.Resources.SQLConnect.CannotConnectTo, ConnectionInfo.DataSource, errorMessage), My.Resources.SQLConnect.ErrorCaption)
                          End If
                      End Sub)
            SetControlsEnabled(True)
            CurrentThread = Nothing
        End If
    End Sub

    Private Sub cmbSQLServer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSQLServer.TextChanged
        ' A different server makes the cached database list invalid, so the next drop-down
        ' searches again.
        Me.cmbDatabaseName.Items.Clear()
    End Sub

    ''' <summary>
    ''' Cria uma linha de execução para conectar o servidor
    ''' </summary>
    Private Sub cmdConnect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdConnect.Click
        ' RememberPassword is taken from the checkbox only at connect time, not while the dialog
        ' is open.
        SetControlsEnabled(False, My.Resources.SQLConnect.ConnectingSQL)
        RememberPassword = Me.chkSavePassword.Checked
        Dim workerThread As New Thread(AddressOf SQLConnectWorkerDoWork)
        workerThread.Name = ThreadNameConnect
        CurrentThread = workerThread
        workerThread.Start(GetConnectionInfo())
    End Sub

    Private Sub SQLConnectWorkerDoWork(ByVal param As Object)
        Dim ConnectionInfo = DirectCast(param, SqlClient.SqlConnectionStringBuilder)
        ' Holds True on success or the exception message on failure; its type decides the outcome
        ' on the UI thread.
        Dim result

        If pTryConnect Then
            If pConnectAsOLEDB Then
                ' Turned off before the SqlClient string is reused with the OLE DB provider.
                ConnectionInfo.AsynchronousProcessing = False
                ' The OLE DB string is the builder's SqlClient string with Provider=SQLOLEDB put
                ' in front.
                Dim myConnection As New OleDb.OleDbConnection("Provider=SQLOLEDB;" & ConnectionInfo.ConnectionString)

                Try
                    myConnection.Open()
                    result = True
                    ActiveConnectionOLEDB = myConnection
                Catch ex As Exception
                    result = ex.Message
                    ActiveConnectionOLEDB = Nothing
                End Try

                ' Close also runs after a failed Open; only the local variable is cleared, and the
                ' public property keeps its reference.
                If pDisposeConnection Then
                    myConnection.Close()
                    myConnection = Nothing
                End If
            Else
                Dim myConnection As New SqlClient.SqlConnection(ConnectionInfo.ConnectionString)

                Try
                    myConnection.Open()
                    result = True
                    ActiveConnection = myConnection
                Catch ex As Exception
                    result = ex.Message
                    ActiveConnection = Nothing
                End Try

                If pDisposeConnection Then
                    myConnection.Close()
                    myConnection = Nothing
                End If
            End If
        Else
            ' Without a test, the entered values are accepted as they are.
            ActiveConnection = Nothing
            result = True
        End If

        ' Written before the identity check, so even an abandoned or failed attempt replaces the
        ' caller's ConnectionInfo with the values from the controls.
        Me.ConnectionInfo = ConnectionInfo

        If CurrentThread Is Threading.Thread.CurrentThread Then
            Me.Invoke(Sub()
                          ' Example: a successful Open gives result True, so the dialog ends with
                          ' OK; a login error gives a String, which re-enables the form and shows
                          ' the message.
                          If (TypeOf result Is Boolean) AndAlso (result = True) Then
                              Me.DialogResult = Windows.Forms.DialogResult.OK
                              Me.Hide()
                          ElseIf TypeOf result Is String Then
                              SetControlsEnabled(True)
                              MessageBox.Show(String.Format(My.Resources.SQLConnect.CannotConnectTo, Me.ConnectionInfo.DataSource, result.ToString), My.Resources.SQLConnect.ErrorCaption)
                          End If
                      End Sub)
            SetControlsEnabled(True)
            CurrentThread = Nothing
        End If
    End Sub

    Private Sub SQLConnectWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles SQLConnectWorker.RunWorkerCompleted

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        ' A running job is abandoned rather than stopped: its thread continues, but clearing
        ' CurrentThread makes it discard its result. The placeholder is removed from the combo it
        ' was filling so the next drop-down searches again.
        If CurrentThread IsNot Nothing Then
            If CurrentThread.Name = ThreadNameServer Then
                cmbSQLServer.Items.Clear()
            ElseIf CurrentThread.Name = ThreadNameDatabase Then
                cmbDatabaseName.Items.Clear()
            End If
            CurrentThread = Nothing
            SetControlsEnabled(True)
            ' Tells FormClosing to cancel the close that this click triggers, so the dialog stays
            ' open after aborting a job.
            Me.cmdCancel.DialogResult = Windows.Forms.DialogResult.None
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal ConnectionString As String)
        InitializeComponent()
        ' The connection string is parsed here so Load can copy its server, database, login and
        ' password into the controls.
        Me.ConnectionInfo = New SqlClient.SqlConnectionStringBuilder(ConnectionString)
    End Sub
End Class
