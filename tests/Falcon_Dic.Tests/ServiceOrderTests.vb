''' <summary>Service orders: open, load, project stage, release, schedule and cancel.</summary>
Public Class ServiceOrderTests

    ''' <summary>
    ''' Reference rows 501 and 502 are added with INSERT IGNORE, so reruns keep rows already present
    ''' instead of failing on duplicate keys. The stage tests expect the codes and descriptions
    ''' given here.
    ''' </summary>
    Public Sub New()
        Db.Open()
        Db.Exec("INSERT IGNORE INTO `falcon`.`tipo_servico` (`id`, `sigla`, `descricao`) VALUES (501, 'MAN', 'Manutenção')")
        Db.Exec("INSERT IGNORE INTO `falcon`.`regiao` (`id`, `sigla`, `descricao`) VALUES (501, 'NRT', 'Norte')")
        Db.Exec("INSERT IGNORE INTO `falcon`.`tipo_motivo_projeto` (`id`, `sigla`, `descricao`) VALUES (501, 'POS', 'Falta de poste'), (502, 'CAB', 'Cabo')")
        Db.Exec("INSERT IGNORE INTO `falcon`.`tipo_motivo_liberar` (`id`, `sigla`, `descricao`) VALUES (501, 'OK', 'Material disponível')")
        Db.Exec("INSERT IGNORE INTO `falcon`.`tipo_motivo_cancelamento` (`id`, `sigla`, `descricao`) VALUES (501, 'DUP', 'Pedido em duplicidade')")
    End Sub

    ''' <summary>A control of the kind given, named as the forms name it.</summary>
    Friend Shared Function Box(Of T As {Control, New})(ByVal Name As String, Optional ByVal Text As String = "") As T
        ' The New constraint lets the control be created here.
        Dim C As New T With {.Name = Name}
        ' Only a TextBox takes the given text. Other kinds, such as DateTimePicker, keep their
        ' defaults, and callers set their values themselves.
        If TypeOf C Is TextBox Then C.Text = Text
        Return C
    End Function

    ''' <summary>A new pending order made by the test; its id.</summary>
    Friend Shared Function New_Order() As Double
        ' The order is pending, with status and sub-status 1 and sub-order 1. Its service text
        ' 'Poda' is what the dispatch tests' board search matches.
        Db.Exec("INSERT INTO `falcon`.`os` (`id_sub`, `dt_cadastro`, `ds_tipo_servico`, `id_tipo_situacao_os`, `id_tipo_situacao_sub_os`) VALUES (1, NOW(), 'Poda', 1, 1)")
        ' In MySQL, LAST_INSERT_ID is per connection, so this returns the id of the INSERT above
        ' when both run on the same connection.
        Return CDbl(Db.Scalar("SELECT LAST_INSERT_ID()"))
    End Function

    Private Shared Function Order_Value(ByVal Id As Double, ByVal Column As String) As Object
        ' Always reads sub-order 1, the only sub-order these tests create.
        Return Db.Scalar("SELECT `" & Column & "` FROM `falcon`.`os` WHERE `id` = " & Id & " AND `id_sub` = 1")
    End Function

    Private Shared Function Count(ByVal Table As String, ByVal Criterion As String) As Integer
        Return CInt(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`" & Table & "` WHERE " & Criterion))
    End Function

    ''' <summary>The three id boxes every stage form starts with (id, order, sub-order).</summary>
    Private Shared Function Id_Boxes(ByVal Id_Os As Double) As Control()
        ' Txt_Id starts at 0. After a successful stage insert it holds the new record's id, which
        ' the tests read back through element 0.
        Return {Box(Of TextBox)("Txt_Id", "0"), Box(Of TextBox)("Txt_Id_Os", CStr(Id_Os)), Box(Of TextBox)("Txt_Id_Os_Sub", "1")}
    End Function

    ''' <summary>Answers a Yes/No message box with Yes (hidden at once, so that it is not answered again).</summary>
    Private Shared Sub Answer_Yes(ByVal Open As Form)
        ' Setting DialogResult on a form shown modally ends its ShowDialog with that value.
        Open.DialogResult = DialogResult.Yes
        Open.Hide()
    End Sub

    <Fact>
    Public Sub Abre_Ordem_Servico_Writes_Order_First_Status_And_Reference_Point()
        Dim Id As Double = 0, Id_Sub As Long = 0, Ok As Boolean = False
        Dim Dt As New DateTimePicker With {.Name = "Dtp_Dt_Os", .Value = New Date(2024, 3, 5, 8, 30, 0)}
        ' Each control feeds the column named after it: Dtp_Dt_Os ends up in dt_os, as the check
        ' below shows.
        Dim Campos As Control() = {Dt, Box(Of TextBox)("Txt_Id_Tipo_Servico", "501"), Box(Of TextBox)("Txt_Prazo_Execucao", "5")}
        Dim Referencia As Control() = {Box(Of TextBox)("Txt_Id_Regiao", "501"), Box(Of TextBox)("Txt_Complemento_Logradouro", "Rua d'Ávila, 10")}

        ' Id and Id_Sub come back filled with the new order's keys: a positive id and sub-order 1.
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Abre_Ordem_Servico(Id, Id_Sub, Campos, Referencia))

        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.True(Id > 0)
        Assert.Equal(1L, Id_Sub)
        Assert.Contains(Ui.Messages, Function(M) M.Contains("Registro salvo com sucesso."))
        ' The service code and description are taken from type 501; the form supplies only the id.
        Assert.Equal("MAN", CStr(Order_Value(Id, "sg_tipo_servico")))
        Assert.Equal("Manutenção", CStr(Order_Value(Id, "ds_tipo_servico")))
        Assert.Equal(5.0, CDbl(Order_Value(Id, "prazo_execucao")))
        Assert.Equal(New Date(2024, 3, 5, 8, 30, 0), CDate(Order_Value(Id, "dt_os")))
        Assert.Equal("PEN", CStr(Order_Value(Id, "sg_tipo_situacao_sub_os")))
        Assert.Equal("Tester O'Neil", CStr(Order_Value(Id, "ds_usuario")))
        ' Opening writes exactly one INC status row, plus a reference point whose region code
        ' comes from region 501.
        Assert.Equal(1, Count("os_situacao", "`id_os` = " & Id & " AND `id_os_sub` = 1 AND `sg_tipo_situacao_os` = 'INC'"))
        ' The apostrophe is doubled in the query text so it matches the stored value, which kept
        ' it intact.
        Assert.Equal(1, Count("os_ponto_referencia", "`id_os` = " & Id & " AND `sg_regiao` = 'NRT' AND `complemento_logradouro` = 'Rua d''Ávila, 10'"))
    End Sub

    <Fact>
    Public Sub Abre_Ordem_Servico_Failing_Shows_The_Error_And_Keeps_The_Callers_Ids()
        ' The -1 values make it visible whether the call writes the keys back on failure.
        Dim Id As Double = -1, Id_Sub As Long = -1, Ok As Boolean = True
        Dim Before As Integer = Count("os", "1 = 1")
        ' Dtp_Dt_Sem_Coluna maps to a column dt_sem_coluna that os does not have, so the insert
        ' fails; the reference controls are Nothing.
        Dim Bad As Control() = {New DateTimePicker With {.Name = "Dtp_Dt_Sem_Coluna"}}

        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Abre_Ordem_Servico(Id, Id_Sub, Bad, Nothing))

        Assert.False(Ok)
        ' The error message carries the derived column name, dt_sem_coluna.
        Assert.Contains(Ui.Messages, Function(M) M.Contains("Erro:") AndAlso M.Contains("dt_sem_coluna"))
        Assert.Equal(-1.0, Id)
        Assert.Equal(-1L, Id_Sub)
        ' The order count is unchanged, so no row was added.
        Assert.Equal(Before, Count("os", "1 = 1"))
    End Sub

    <Fact>
    Public Sub Select_Os_Fills_Boxes_And_Pickers_From_The_Order_And_Clears_Nulls()
        Dim Id As Double = New_Order()
        ' Only dt_os is set; sg_tipo_servico and dt_projeto_ini stay NULL from New_Order.
        Db.Exec("UPDATE `falcon`.`os` SET `dt_os` = '2024-06-01 10:00:00' WHERE `id` = " & Id)
        Dim Ds As TextBox = Box(Of TextBox)("Txt_Ds_Tipo_Servico", "velho")
        Dim Sg As TextBox = Box(Of TextBox)("Txt_Sg_Tipo_Servico", "velho")
        Dim Dt As New DateTimePicker With {.Name = "Dtp_Dt_Os"}
        Dim Null_Dt As New DateTimePicker With {.Name = "Dtp_Dt_Projeto_Ini"}

        Ui.Run_Answering(Sub() Mod_Ordem_Servico.Select_Os(Id, 1, New Control() {Null_Dt, Ds, Sg, Dt}))

        Assert.Empty(Ui.Messages)
        Assert.Equal("Poda", Ds.Text)
        ' A NULL column clears the box, so the old text 'velho' becomes empty rather than staying.
        Assert.Equal("", Sg.Text)
        Assert.Equal(New Date(2024, 6, 1, 10, 0, 0), Dt.Value)
        ' A NULL date sets the picker to the fixed value asserted here instead of leaving it
        ' untouched.
        Assert.Equal(New Date(1900, 1, 1), Null_Dt.Value)
    End Sub

    <Fact>
    Public Sub Project_Stage_Is_Saved_With_Its_Motives_Loaded_Back_And_Deleted()
        Dim Id_Os As Double = New_Order()
        ' Motives are staged before the project exists, so the staging table is created first.
        Mod_Ordem_Servico.Create_Temporary_Table_Os_Projeto_Motivo()
        Ui.Run_Answering(Sub()
                             Mod_Ordem_Servico.Insert_Temporary_Table_OS_Projeto_Motivo(0, 501, "Falta de poste", 0)
                             ' Adding motive 501 a second time is refused with the single message
                             ' checked below; the third call then adds 502.
                             Mod_Ordem_Servico.Insert_Temporary_Table_OS_Projeto_Motivo(0, 501, "Falta de poste", 0)
                             Mod_Ordem_Servico.Insert_Temporary_Table_OS_Projeto_Motivo(0, 502, "Cabo", 0)
                         End Sub)
        Assert.Contains("Este motivo já foi incluído!", Assert.Single(Ui.Messages))

        Dim Campos As Control() = Id_Boxes(Id_Os).Concat({New DateTimePicker With {.Name = "Dtp_Dt_Projeto", .Value = New Date(2024, 4, 2, 9, 0, 0)},
                                                        Box(Of TextBox)("Txt_Observacao", "Trocar poste")}).ToArray()
        Dim Ok As Boolean = False
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Insert_Os_Projeto(Campos))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Dim Id_Projeto As Double = CDbl(Campos(0).Text)
        Assert.True(Id_Projeto > 0)
        ' The two staged motives are copied under the new project id; the refused duplicate adds
        ' nothing.
        Assert.Equal(2, Count("os_projeto_motivo", "`id_os_projeto` = " & Id_Projeto))
        Assert.Equal(1, CInt(Order_Value(Id_Os, "projeto")))
        Assert.Equal("EPR", CStr(Order_Value(Id_Os, "sg_tipo_situacao_sub_os")))
        Assert.Equal(New Date(2024, 4, 2, 9, 0, 0), CDate(Order_Value(Id_Os, "dt_projeto_ini")))
        ' The project stage sets the projeto flag, sub-status EPR (id 2) and the start date from
        ' the picker, and it adds one status row.
        Assert.Equal(1, Count("os_situacao", "`id_os` = " & Id_Os & " AND `id_tipo_situacao_sub_os` = 2"))

        ' Loaded back into a form, with the status labels of the record.
        Dim Form As New Form With {.Text = "Projeto"}
        Dim Loaded As Control() = {Box(Of TextBox)("Txt_Id"), Box(Of TextBox)("Txt_Id_Os"), Box(Of TextBox)("Txt_Observacao"), New DateTimePicker With {.Name = "Dtp_Dt_Projeto"}}
        Form.Controls.AddRange(Loaded)
        Dim Labels As ToolStripStatusLabel() = {New ToolStripStatusLabel With {.Name = "Tssl_Dt_Cadastro"}, New ToolStripStatusLabel With {.Name = "Tssl_Usuario_Data"}}
        ' Loading fills the named controls and status labels: the registration date after
        ' "Cadastrado em:" as dd/MM/yyyy, and the user in the second label.
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Load_Os_Projeto(Id_Projeto, Form, Loaded, Labels))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal(CStr(Id_Os), Loaded(1).Text)
        Assert.Equal("Trocar poste", Loaded(2).Text)
        Assert.Equal(New Date(2024, 4, 2, 9, 0, 0), CType(Loaded(3), DateTimePicker).Value)
        Assert.Equal("Cadastrado em: " & Date.Today.ToString("dd/MM/yyyy"), Labels(0).Text)
        Assert.Contains("Tester O'Neil", Labels(1).Text)

        Mod_Ordem_Servico.Create_Temporary_Table_Os_Projeto_Motivo()
        ' The count filters by the project id, so it sees only rows loaded for this project, not
        ' rows staged earlier with id 0.
        Ui.Run_Answering(Sub() Mod_Ordem_Servico.Load_Os_Projeto_Motivo(Id_Projeto))
        Assert.Equal(2, CInt(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`tmp_os_projeto_motivo` WHERE `id_os_projeto` = " & Id_Projeto)))

        ' Deleting asks first: No keeps the record, Yes removes it with its motives.
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Delete_Os_Projeto(Id_Projeto))
        Assert.False(Ok)
        Assert.Equal(1, Count("os_projeto", "`id` = " & Id_Projeto))
        ' With Answer_Yes the deletion goes through and also removes the project's motive rows.
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Delete_Os_Projeto(Id_Projeto), AddressOf Answer_Yes)
        Assert.True(Ok, "delete: " & String.Join(" | ", Ui.Messages))
        Assert.Equal(0, Count("os_projeto", "`id` = " & Id_Projeto))
        Assert.Equal(0, Count("os_projeto_motivo", "`id_os_projeto` = " & Id_Projeto))
    End Sub

    <Fact>
    Public Sub Load_Os_Projeto_Navigates_And_Reports_A_Missing_Record()
        Dim Id_Os As Double = New_Order()
        Db.Exec("INSERT INTO `falcon`.`os_projeto` (`dt_cadastro`, `id_os`, `id_os_sub`, `observacao`) VALUES (NOW(), " & Id_Os & ", 1, 'primeiro'), (NOW(), " & Id_Os & ", 1, 'segundo')")
        ' The second project is the one with the higher id.
        Dim Second As Double = CDbl(Db.Scalar("SELECT MAX(`id`) FROM `falcon`.`os_projeto`"))
        Dim Form As New Form With {.Text = "Projeto"}
        Dim Obs As TextBox = Box(Of TextBox)("Txt_Observacao")
        Dim Ok As Boolean = False

        ' Navigating "Previous" from the second project loads the first one, whose observation is
        ' 'primeiro'.
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Load_Os_Projeto(Second, Form, New Control() {New DateTimePicker With {.Name = "Dtp_Dt_Projeto"}, Obs}, New ToolStripStatusLabel() {}, "", "Previous"))
        Assert.True(Ok)
        Assert.Equal("primeiro", Obs.Text)

        ' An id beyond the second project matches no record, so the call returns False with
        ' "Registro inválido".
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Load_Os_Projeto(Second + 1000, Form, New Control() {Obs}, New ToolStripStatusLabel() {}))
        Assert.False(Ok)
        Assert.Contains(Ui.Messages, Function(M) M.Contains("Registro inválido"))
    End Sub

    <Fact>
    Public Sub Release_Schedule_And_Cancel_Move_The_Order_Through_Its_Status()
        Dim Id_Os As Double = New_Order()
        Dim Ok As Boolean = False

        Dim Liberar As Control() = Id_Boxes(Id_Os).Concat({New DateTimePicker With {.Name = "Dtp_Dt_Liberacao", .Value = New Date(2024, 5, 10)},
                                                         Box(Of TextBox)("Txt_Id_Tipo_Motivo_Liberar", "501"), Box(Of TextBox)("Txt_Observacao", "ok")}).ToArray()
        ' The second array lists the controls that must not be empty; here it holds the order-id
        ' box.
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Insert_Os_Liberar(Liberar, {Liberar(1)}))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal(1, Count("os_liberar", "`id` = " & Liberar(0).Text & " AND `ds_tipo_motivo_liberar` = 'Material disponível'"))
        ' Release sets operacao to 1, sub-status 4 and the release date, and copies the motive
        ' description from type 501.
        Assert.Equal(1, CInt(Order_Value(Id_Os, "operacao")))
        Assert.Equal(4, CInt(Order_Value(Id_Os, "id_tipo_situacao_sub_os")))
        Assert.Equal(New Date(2024, 5, 10), CDate(Order_Value(Id_Os, "dt_liberacao")))

        Dim Agendar As Control() = Id_Boxes(Id_Os).Concat({New DateTimePicker With {.Name = "Dtp_Dt_Agendamento", .Value = New Date(2024, 5, 12)},
                                                          Box(Of TextBox)("Txt_Tempo_Estimado", "3")}).ToArray()
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Insert_Os_Agendamento(Agendar))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        ' Scheduling stores the estimated time and sets the agendamento flag, leaving sub-status 4
        ' as release left it.
        Assert.Equal(3.0, CDbl(Db.Scalar("SELECT `tempo_estimado` FROM `falcon`.`os_agendamento` WHERE `id` = " & Agendar(0).Text)))
        Assert.Equal(1, CInt(Order_Value(Id_Os, "agendamento")))
        Assert.Equal(4, CInt(Order_Value(Id_Os, "id_tipo_situacao_sub_os")))
        Assert.Equal(New Date(2024, 5, 12), CDate(Order_Value(Id_Os, "dt_agendamento")))

        Dim Cancelar As Control() = Id_Boxes(Id_Os).Concat({New DateTimePicker With {.Name = "Dtp_Dt_Cancelamento", .Value = New Date(2024, 5, 13, 14, 0, 0)},
                                                           Box(Of TextBox)("Txt_Id_Tipo_Motivo_Cancelamento", "501")}).ToArray()
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Insert_Os_Cancelamento(Cancelar, {Cancelar(1)}))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal("Pedido em duplicidade", CStr(Db.Scalar("SELECT `ds_tipo_motivo_cancelamento` FROM `falcon`.`os_cancelamento` WHERE `id` = " & Cancelar(0).Text)))
        ' Cancellation sets status CAN, sub-status 9 and the cancellation time, and copies the
        ' motive description.
        Assert.Equal("CAN", CStr(Order_Value(Id_Os, "sg_tipo_situacao_os")))
        Assert.Equal(9, CInt(Order_Value(Id_Os, "id_tipo_situacao_sub_os")))
        Assert.Equal(New Date(2024, 5, 13, 14, 0, 0), CDate(Order_Value(Id_Os, "dt_cancelamento")))
        ' Scheduling changes only the flag: release and cancellation each add a status row.
        Assert.Equal(2, Count("os_situacao", "`id_os` = " & Id_Os))
    End Sub

    <Fact>
    Public Sub Stages_Refuse_Empty_Required_Fields_And_Write_Nothing()
        Dim Id_Os As Double = New_Order()
        Dim Ok As Boolean = True
        Dim Liberar As Control() = Id_Boxes(Id_Os).Concat({Box(Of TextBox)("Txt_Id_Tipo_Motivo_Liberar", "")}).ToArray()
        ' Here the required array holds the empty motive box, so the call refuses. Its message
        ' contains "Tipo Motivo Liberar", the words of the box's name after Txt_Id_.
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Insert_Os_Liberar(Liberar, {Liberar(3)}))
        Assert.False(Ok)
        Assert.Contains(Ui.Messages, Function(M) M.Contains("Tipo Motivo Liberar"))

        ' With an empty Txt_Id_Os the project stage is refused.
        Dim Projeto As Control() = {Box(Of TextBox)("Txt_Id", "0"), Box(Of TextBox)("Txt_Id_Os", ""), Box(Of TextBox)("Txt_Id_Os_Sub", "1")}
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Insert_Os_Projeto(Projeto))
        Assert.False(Ok)
        ' Neither refused stage changed the order's operacao or projeto flags.
        Assert.Equal(0, CInt(Order_Value(Id_Os, "operacao")))
        Assert.Equal(0, CInt(Order_Value(Id_Os, "projeto")))
    End Sub

End Class
