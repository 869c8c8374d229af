''' <summary>Asset movements part 2: metering sets (the helpers are MovementKit's, in MovementPart1Tests.vb).</summary>
Public Class MovementPart2Tests

    Private Shared ReadOnly Day As New Date(2024, 5, 6)

    ''' <summary>
    ''' xUnit creates a new instance for each test, so this reset and reseed runs before every test.
    ''' Each test therefore starts with set 11001 and its companions, and no movement rows for the
    ''' 11000–11999 range.
    ''' </summary>
    Public Sub New()
        Db.Open()
        For Each T As String In {"conjunto_medicao", "conjunto_medicao_del", "conjunto_medicao_dlo", "conjunto_medicao_pat", "un_consumidor", "un_consumidor_dlo"}
            Db.Exec("DELETE FROM `falcon`.`" & T & "` WHERE `id` BETWEEN 11000 AND 11999")
        Next
        ' Movement rows are keyed by the set they describe rather than by their own id, so they
        ' are cleared through id_conjunto_medicao.
        Db.Exec("DELETE FROM `falcon`.`conjunto_medicao_dmv` WHERE `id_conjunto_medicao` BETWEEN 11000 AND 11999")
        ' The set's type columns ('TC', 'Trifasico') are seeded here so that the form test can
        ' read them back.
        Db.Exec("INSERT INTO `falcon`.`conjunto_medicao` (`id`, `nr_serie`, `descricao`, `id_tipo_conjunto_medicao`, `sg_tipo_conjunto_medicao`, `ds_tipo_conjunto_medicao`) VALUES (11001, 'CM-1', 'Conjunto um', 2, 'TC', 'Trifasico')")
        For Each Suffix As String In {"_del", "_dlo", "_pat"}
            Db.Exec("INSERT INTO `falcon`.`conjunto_medicao" & Suffix & "` (`id`) VALUES (11001)")
        Next
        Db.Exec("INSERT INTO `falcon`.`un_consumidor` (`id`) VALUES (11001)")
        Db.Exec("INSERT INTO `falcon`.`un_consumidor_dlo` (`id`) VALUES (11001)")
        ' INSERT IGNORE keeps lookup rows that already exist under these ids. The shared reference
        ' rows are added only when they are absent, and a second run does not fail on duplicates.
        Db.Exec("INSERT IGNORE INTO `falcon`.`tipo_eq_movimento` (`id`, `sigla`, `descricao`) VALUES (1, 'I', 'Instalacao'), (2, 'R', 'Retirada'), (3, 'D', 'Desativacao')")
        Db.Exec("INSERT IGNORE INTO `falcon`.`tipo_situacao_dmv` (`id`, `sigla`, `descricao`) VALUES (1, 'INC', 'Inclusao')")
    End Sub

    <Fact>
    Public Sub Metering_Set_Install_Stamps_Install_Dates_Fills_The_Form_And_Its_Job_Runs()
        Dim Ok As Boolean
        ' The install rule writes one movement row for set 11001 and marks the set Instalado. The
        ' install date goes into _dlo, and the removal date there stays null.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Add_Conjunct_Meterage_Dmv(11001, 0, 11001, Day, Day, Clas_Objetos.CO_Rule_Mov_Eq_Install, 0, 0, False, 0, 0))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal("1", Str("SELECT COUNT(*) FROM `falcon`.`conjunto_medicao_dmv` WHERE `id_conjunto_medicao` = 11001"))
        Assert.Equal("Instalado", Str("SELECT `ds_situacao_conjunto_medicao` FROM `falcon`.`conjunto_medicao` WHERE `id` = 11001"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_instalacao`, '%Y-%m-%d') FROM `falcon`.`conjunto_medicao_dlo` WHERE `id` = 11001"))
        Assert.Null(Str("SELECT `dt_retirado` FROM `falcon`.`conjunto_medicao_dlo` WHERE `id` = 11001"))
        Dim F = Form_With("Txt_Nr_Serie", "Txt_Id_Tipo_conjunto_medicao", "Txt_Ds_Tipo_conjunto_medicao")
        Ui.Run_Answering(Sub() Mod_Query.Set_Dmv_Conjunct_Meterage(F, 11001))
        Assert.Equal("CM-1", Text_Of(F, "Txt_Nr_Serie"))
        Assert.Equal("Trifasico", Text_Of(F, "Txt_Ds_Tipo_conjunto_medicao"))
        ' The installation type is only asserted after the job is created, and it is awaited
        ' rather than read once.
        Mod_Query.Create_Job_Upd_Conjunct_Meterage()
        Assert.Equal("R", Wait_For("SELECT `tipo_instalacao` FROM `falcon`.`conjunto_medicao` WHERE `id` = 11001", "R"))
    End Sub

    <Fact>
    Public Sub Deactivating_A_Metering_Set_Stamps_Removal_Dates_With_Its_Own_Labels()
        Dim Ok As Boolean
        ' Situation 3 is expected to give the acronym DES and to stamp the deactivation date in
        ' the _pat companion. The install date in _dlo stays empty.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Upd_Conjunct_Meterage_Situation(11001, 3, Day))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal("DES", Str("SELECT `sg_situacao_conjunto_medicao` FROM `falcon`.`conjunto_medicao` WHERE `id` = 11001"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_desativacao`, '%Y-%m-%d') FROM `falcon`.`conjunto_medicao_pat` WHERE `id` = 11001"))
        Assert.Null(Str("SELECT `dt_instalacao` FROM `falcon`.`conjunto_medicao_dlo` WHERE `id` = 11001"))
    End Sub

End Class
