Imports System.Configuration

''' <summary>
''' The host's part, as a host program does it at start-up: connection from App.config, the signed-in
''' user from its `usuario` row, the integration settings (Clas_Config) and the catalogue caches, then
''' the registration form of regiao.
''' </summary>
Public Module Program

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread>
    Public Sub Main()
        Application.EnableVisualStyles()
        ' A failure while connecting, signing in or loading the caches shows its message, and Main
        ' returns before any form opens.
        Try
            Open_Connection()
            ' The login comes from the App.config key "Usuario", falling back to "admin".
            Sign_In(Setting("Usuario", "admin"))
            Load_Settings_And_Caches()
        Catch ex As Exception
            MessageBox.Show("Não foi possível iniciar: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
        ' Run blocks until the form closes, and only then is the shared connection closed.
        Application.Run(New Frm_Regiao())
        Clas_MySQL.Adodb_Connection.Close()
    End Sub

    ''' <summary>
    ''' A missing key and an empty value both give the default, so an App.config entry for Port with
    ''' value "" still yields 3306.
    ''' </summary>
    Private Function Setting(ByVal Key As String, ByVal Default_Value As String) As String
        Dim Value As String = ConfigurationManager.AppSettings(Key)
        Return If(String.IsNullOrEmpty(Value), Default_Value, Value)
    End Function

    ''' <summary>Opens the shared connection and names its schema and user.</summary>
    Private Sub Open_Connection()
        ' The database name is used three times: in the connection string, as the schema name and
        ' as Integracao.BD_Falcon.
        Dim Database As String = Setting("Database", "falcon")
        ' AllowUserVariables=true lets statements use @ user variables.
        Clas_MySQL.Adodb_Connection.Open("Server=" & Setting("Server", "127.0.0.1") & ";Port=" & Setting("Port", "3306") & ";Database=" & Database &
                                         ";Uid=" & Setting("User", "falcon") & ";Pwd=" & Setting("Password", "") & ";AllowUserVariables=true")
        Clas_MySQL.MySql_Schema_Name = Database
        Clas_MySQL.MySql_User_Name = Setting("User", "falcon")
        Clas_Main.Integracao.BD_Falcon = Database
        Clas_Main.Tables_Prefix = Setting("Tables_Prefix", "falcon")
    End Sub

    ''' <summary>Copies the user's row into Clas_Main.Usuario.</summary>
    Private Sub Sign_In(ByVal Login As String)
        ' The login is sent as a ? parameter instead of being joined into the SQL, and only active
        ' rows match.
        Dim Cmd As New ADODB.Command With {.ActiveConnection = Clas_MySQL.Adodb_Connection,
                                           .CommandText = "SELECT * FROM `usuario` WHERE `login` = ? AND `ativo` = 1"}
        Cmd.Parameters.Append(Cmd.CreateParameter("login", ADODB.DataTypeEnum.adVariant, ADODB.ParameterDirectionEnum.adParamInput, 40, Login))
        Dim Rs As ADODB.Recordset = Cmd.Execute()
        ' An unknown or inactive login ends start-up through Main's Catch.
        If Rs.RecordCount = 0 Then Throw New InvalidOperationException("usuário '" & Login & "' não encontrado")
        With Clas_Main.Usuario
            ' Each column is converted directly, so a NULL in any of them throws and likewise
            ' aborts start-up.
            .Id = CLng(Rs.Fields("id").Value)
            .Name = CStr(Rs.Fields("nome").Value)
            .Identify = CStr(Rs.Fields("login").Value)
            .Acess_Type = CStr(Rs.Fields("tipo_acesso").Value)
            .Menu_Profile = CLng(Rs.Fields("id_perfil_menu").Value)
            .Rule = CBool(Rs.Fields("regra").Value)
            .Rule_New = CBool(Rs.Fields("regra_novo").Value)
            .Rule_Save = CBool(Rs.Fields("regra_salvar").Value)
            .Rule_Delete = CBool(Rs.Fields("regra_excluir").Value)
            .Rule_Search = CBool(Rs.Fields("regra_pesquisar").Value)
            .Rule_Default = CBool(Rs.Fields("regra_padrao").Value)
            .Rule_Include = CBool(Rs.Fields("regra_incluir").Value)
            .Rule_Remove = CBool(Rs.Fields("regra_remover").Value)
            .Rule_Replace = CBool(Rs.Fields("regra_substituir").Value)
        End With
        Rs.Close()
    End Sub

    ''' <summary>The integration settings, then the caches the forms read.</summary>
    Private Sub Load_Settings_And_Caches()
        ' These calls run before the checks below that read Integracao's schema names.
        Clas_Config.Initialize_Schema_Name_Integration()
        Clas_Config.Initialize_Integration_Tables()
        Clas_Config.Initialize_Criterions_Group_Unity()
        Clas_Config.Initialize_Layer_Index()
        Clas_Config.Intialize_Gps()

        Mod_Structure_Table.Init_Thread_Table_Structure()
        Mod_Structure_Table.Init_Thread_Table_Comment()
        Mod_Structure_Table.Init_Thread_Table_Referenced()
        ' Each optional structure cache is started only when its schema name is not empty.
        If Clas_Main.Integracao.BD_Cep_Nss <> "" Then Mod_Structure_Table.Init_Thread_Cep_Structure()
        If Clas_Main.Integracao.BD_Vida <> "" Then Mod_Structure_Table.Init_Thread_Life_Strucuture()
        If Clas_Main.Integracao.BD_Medicao <> "" Then Mod_Structure_Table.Init_Thread_Meterage_Structure()
        If Clas_Main.Integracao.BD_Almox <> "" Then Mod_Structure_Table.Init_Thread_Warehouse_Structure()
        If Clas_Main.Integracao.BD_LinkCenter <> "" Then Mod_Structure_Table.Init_Thread_Commercial_Structure()
        ' This runs before the form is created; the form reads its column lists through
        ' Get_Fields_Control and Mod_Search_Setting.
        Mod_Search_Setting.Init_Search_Setting()
        Clas_Patrimony.Init_Thread_Cnf_Patrimony()
        Mod_Equipe_Colaborador.Init_Equipe_Colaborador()
    End Sub

End Module
