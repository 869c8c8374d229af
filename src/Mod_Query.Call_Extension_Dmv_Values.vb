' Writes movement history rows for a ramal de ligação into the CO_Table_Ramal_Ligacao_Dmv table of
' the BD_Falcon database. It writes one row for an install or a removal and two linked rows for a
' replacement. Add_Call_Extension_Dmv first reads every code and description it needs, one column
' per Mod_Hand.Get_Value_Field_Table call, so each INSERT stores copies of the consumer unit,
' region, reason, situation, material and PAT texts beside their ids. Id_Situation then picks the
' branch, whose INSERT strings run on the shared Clas_MySQL.Adodb_Connection.
' Upd_Call_Extension_Situation then moves the extension to installed or retired, and removals also
' file a laudo through Add_Laudo. The Boolean result comes from those situation updates, and any
' exception is shown in a MessageBox and turned into False.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Falcon_Sup
Imports System.Windows.Forms
Partial Public Module Mod_Query

    ''' <summary>
    ''' Id_Call_Extension is the extension being installed and Id_Call_Extension_Old is the one
    ''' being taken out; install uses only the first, remove only the second, replace both. Optional
    ''' ids left at 0 are treated as absent: their lookups are skipped and their columns are written
    ''' as NULL through IIf. Id_Call_Extension, Id_Call_Extension_Old, Id_Un_Consumer and the two
    ''' reason ids are instead concatenated straight into the SQL, so a 0 there is stored as 0.
    ''' Returns True when the situation updates succeed, False after any exception.
    ''' </summary>
    Public Function Add_Call_Extension_Dmv(ByVal Id_Call_Extension As Double, ByVal Id_Call_Extension_Old As Double, ByVal Id_Un_Consumer As Double, _
                                           ByVal Date_Value_Install As Date, ByVal Date_Value_Remove As Date, ByVal Id_Situation As String, _
                                           ByVal Id_Type_Reason_Movement As Long, ByVal Id_Type_Reason_Movement_old As Long, _
                                           ByVal Deactive As Boolean, ByVal Id_Region As Double, ByVal Id_Region_Old As Double, ByVal Qtd_Uc As Integer, _
                                           Optional ByVal Observation As String = Nothing, Optional ByVal Id_Sequencia_Os As Double = 0, _
                                           Optional ByVal Id_Protocolo As Double = 0, Optional ByVal Id_Sub_Protocolo As Integer = 0, _
                                           Optional ByVal Id_Pat As Double = 0, Optional ByVal Id_Pat_Det As Double = 0, Optional ByVal Id_Pat_Det_Old As Double = 0, _
                                           Optional ByVal Id_Laudo_Almox As Double = 0, Optional ByVal Ds_Laudo_Almox As String = "", _
                                           Optional ByVal Id_Saida_Almox As Double = 0, Optional ByVal Ds_Saida_Almox As String = "", _
                                          Optional ByVal Validacao As String = "", Optional ByVal Parecer As String = "") As Boolean

        ' Starts True and is only overwritten by Upd_Call_Extension_Situation results. So an
        ' Id_Situation that matches none of the three Case constants returns True without writing
        ' anything. A removal with Qtd_Uc of 2 or more also returns True, with only its movement
        ' row and laudo written.
        Dim ok As Boolean = True
        ' One buffer reused for every INSERT; in the replace branch it is overwritten with the
        ' second statement only after the first has been executed.
        Dim Str_Query As String = String.Empty
        ' Auto-increment id of the movement row written for the old extension. It is set only in
        ' the remove and replace branches, right after that row is inserted. It is then handed to
        ' Add_Laudo and, in replace, stored as id_parent of the new extension's row.
        Dim Id_Call_Extension_Dmv As Double = 0

        ' Sigla and description of the new extension, filled only when Id_Call_Extension > 0;
        ' otherwise they stay empty and are still passed into the install or replace INSERT.
        Dim Sg_Ramal As String = String.Empty
        Dim Ds_Ramal As String = String.Empty

        ' Same pair for the outgoing extension, filled only when Id_Call_Extension_Old > 0 and
        ' used by the remove and replace rows.
        Dim Sg_Ramal_Old As String = String.Empty
        Dim Ds_Ramal_Old As String = String.Empty

        ' The situation id is read from the CO_View_Ramal_Ligacao view first, and only then are
        ' its sigla and description read from the situation table with that id, so these three
        ' must be filled in that order. When the id stays 0, the id_situacao_ramal_ligacao column
        ' becomes NULL.
        Dim Id_Situacao_Ramal_Ligacao As Double = 0
        Dim Sg_Situacao_Ramal_Ligacao As String = String.Empty
        Dim Ds_Situacao_Ramal_Ligacao As String = String.Empty
        ' Install date of the outgoing extension as currently stored; only the replace branch
        ' writes it, into the old row's dt_instalacao.
        Dim Dt_Instalacao_Ramal As Date = Nothing

        ' Situation of the outgoing extension before this movement, read in the
        ' Id_Call_Extension_Old block and copied onto the old row.
        Dim Id_Situacao_Ramal_Ligacao_Old As Double = 0
        Dim Sg_Situacao_Ramal_Ligacao_Old As String = String.Empty
        Dim Ds_Situacao_Ramal_Ligacao_Old As String = String.Empty


        ' Region texts for Id_Region, looked up inside the new-extension block, so a region id
        ' given with Id_Call_Extension = 0 is written with empty texts.
        Dim Sg_Regiao As String = String.Empty
        Dim Ds_Regiao As String = String.Empty

        ' Region texts for Id_Region_Old, looked up inside the old-extension block and written on
        ' the old row only.
        Dim Sg_Regiao_Old As String = String.Empty
        Dim Ds_Regiao_Old As String = String.Empty

        ' Texts of Mod_Business_Rules.Id_Type_Movement_Situation_Include. They are read once
        ' before the branch, and every INSERT below stores this same include situation, whichever
        ' Case runs.
        Dim Sg_Tipo_Situacao As String = String.Empty
        Dim Ds_Tipo_Situacao As String = String.Empty

        ' PAT description, shared by the old and new rows of a replacement because both use the
        ' single Id_Pat parameter.
        Dim Ds_Pat As String = String.Empty

        ' Order fields of the PAT detail line Id_Pat_Det, written on the row of the incoming
        ' extension.
        Dim Modelo As String = String.Empty
        Dim Ordem As String = String.Empty
        Dim Sub_Ordem As String = String.Empty

        ' Order fields of Id_Pat_Det_Old, written on the row of the outgoing extension.
        Dim Modelo_Old As String = String.Empty
        Dim Ordem_Old As String = String.Empty
        Dim Sub_Ordem_Old As String = String.Empty

        'verifica o id pela equipe de movimentação
        Dim Id_Tipo_Eq_Movimento As Long = 0
        'Declaração do tipo de equipe de movimentação
        Dim Sg_Tipo_Eq_Movimento As String = String.Empty
        ' Texts of the movement type set for the incoming extension; install and replace set the
        ' id to 1 before reading them.
        Dim Ds_Tipo_Eq_Movimento As String = String.Empty


        ' Reason texts for Id_Type_Reason_Movement, filled inside the Id_Call_Extension > 0 block
        ' together with the new extension's data.
        Dim Sg_Tipo_Motivo_Movimento As String = String.Empty
        Dim Ds_Tipo_Motivo_Movimento As String = String.Empty


        ' Movement type of the outgoing extension: 3 when the old reason id is 6 or Deactive is
        ' True, otherwise 2. It is chosen inside the remove and replace branches, not during the
        ' lookups.
        Dim Id_Tipo_Eq_Movimento_Old As Long = 0
        Dim Sg_Tipo_Eq_Movimento_Old As String = String.Empty
        Dim Ds_Tipo_Eq_Movimento_Old As String = String.Empty


        ' Reason texts for Id_Type_Reason_Movement_old. The old-extension block gates them, so
        ' they stay empty whenever Id_Call_Extension_Old is 0 even if the reason id is set.
        Dim Sg_Tipo_Motivo_Movimento_Old As String = String.Empty
        Dim Ds_Tipo_Motivo_Movimento_Old As String = String.Empty

        Dim Id_Colaborador As Double = 0

        ' Phase and neutral material of the incoming extension, read from CO_View_Ramal_Ligacao.
        ' Each Sg_ variable actually receives the ds_material_almox_* column and is written back
        ' to that same column.
        Dim Id_Material_Fase As Double = 0
        Dim Sg_Material_Fase As String = String.Empty

        Dim Id_Material_Neutro As Double = 0
        Dim Sg_Material_Neutro As String = String.Empty

        ' Phase and neutral material of the outgoing extension. They go both into the old row and
        ' into the material arrays passed to Add_Laudo.
        Dim Id_Material_Fase_Old As Double = 0
        Dim Sg_Material_Fase_Old As String = String.Empty

        Dim Id_Material_Neutro_Old As Double = 0
        Dim Sg_Material_Neutro_Old As String = String.Empty

        ' Wire count, lengths and phase/neutral kilograms of the outgoing extension from the view.
        ' None of them is written to a movement row; they are forwarded unchanged to Add_Laudo.
        Dim Qtd_Fios_Pat As Integer = 0
        Dim Vl_comprimento_Pat As Double = 0
        Dim Vl_total_comprimento_Pat As Double = 0
        Dim Vl_comprimento_extra As Double = 0
        Dim Vl_Material_Almox_Kg_Fase As Double = 0
        Dim Vl_Material_Almox_Kg_Neutro As Double = 0

        ' Consumer unit description and the zlc, zona, livro and conta fields, read for
        ' Id_Un_Consumer without any guard and copied onto every row this function inserts.
        Dim Un_Consumidor As String = String.Empty
        Dim zlc As String = String.Empty
        Dim zona As String = String.Empty
        Dim livro As String = String.Empty
        Dim conta As String = String.Empty

        ' Everything from here on, including the lookups, runs inside this Try, so a failing read
        ' aborts the call before any INSERT is attempted.
        Try

            'Pegando dados da situaçao do movimento
            Sg_Tipo_Situacao = Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                             Clas_Objetos.CO_Table_Tipo_Situacao_Dmv,
                                                             "`id` = " & Mod_Business_Rules.Id_Type_Movement_Situation_Include, "", Clas_Main.Integracao.BD_Falcon, False, False)

            ' Both include-situation reads query the same row by
            ' Mod_Business_Rules.Id_Type_Movement_Situation_Include, one column per call.
            Ds_Tipo_Situacao = Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                               Clas_Objetos.CO_Table_Tipo_Situacao_Dmv,
                                                             "`id` = " & Mod_Business_Rules.Id_Type_Movement_Situation_Include, "", Clas_Main.Integracao.BD_Falcon, False, False)

            'Pegando dados da unidade consumidora
            Un_Consumidor = Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                             Clas_Objetos.CO_Table_Un_Consumidor,
                                                             "`id` = " & Id_Un_Consumer, "", Clas_Main.Integracao.BD_Falcon, False, False)

            ' Each consumer unit field costs its own query against the same row; adding another
            ' copied column means adding another call of this form.
            zlc = Mod_Hand.Get_Value_Field_Table("`zlc`",
                                                 Clas_Objetos.CO_Table_Un_Consumidor,
                                                 "`id` = " & Id_Un_Consumer, "", Clas_Main.Integracao.BD_Falcon, False, False)
            zona = Mod_Hand.Get_Value_Field_Table("`zona`",
                                                   Clas_Objetos.CO_Table_Un_Consumidor,
                                                   "`id` = " & Id_Un_Consumer, "", Clas_Main.Integracao.BD_Falcon, False, False)
            livro = Mod_Hand.Get_Value_Field_Table("`livro`",
                                                    Clas_Objetos.CO_Table_Un_Consumidor,
                                                    "`id` = " & Id_Un_Consumer, "", Clas_Main.Integracao.BD_Falcon, False, False)
            conta = Mod_Hand.Get_Value_Field_Table("`conta`",
                                                   Clas_Objetos.CO_Table_Un_Consumidor,
                                                    "`id` = " & Id_Un_Consumer, "", Clas_Main.Integracao.BD_Falcon, False, False)


            'pegando dados de movimento do ramal de ligaçáo
            If Id_Call_Extension > 0 Then
                ' New-extension block: sigla, description, reason, region, situation and materials
                ' are all read only when Id_Call_Extension > 0, so an install called with 0
                ' inserts a row with id 0 and empty texts.
                Sg_Ramal = Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                              Clas_Objetos.CO_Table_Ramal_Ligacao,
                                                              "`id` = " & Id_Call_Extension, "", Clas_Main.Integracao.BD_Falcon, False, False)

                Ds_Ramal = Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                           Clas_Objetos.CO_Table_Ramal_Ligacao,
                                                          "`id` = " & Id_Call_Extension, "", Clas_Main.Integracao.BD_Falcon, False, False)

                ' Reason texts are keyed by Id_Type_Reason_Movement, but sit in this block, so
                ' they depend on Id_Call_Extension being positive as well.
                Sg_Tipo_Motivo_Movimento = Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                              Clas_Objetos.CO_Table_Tipo_Motivo_Movimento,
                                                              "`id` = " & Id_Type_Reason_Movement, "", Clas_Main.Integracao.BD_Falcon, False, False)

                Ds_Tipo_Motivo_Movimento = Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                              Clas_Objetos.CO_Table_Tipo_Motivo_Movimento,
                                                              "`id` = " & Id_Type_Reason_Movement, "", Clas_Main.Integracao.BD_Falcon, False, False)

                ' Region sigla and description for Id_Region, each read separately from
                ' CO_Table_Regiao.
                Sg_Regiao = Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                            Clas_Objetos.CO_Table_Regiao,
                                                          "`id` = " & Id_Region, "", Clas_Main.Integracao.BD_Falcon, False, False)

                Ds_Regiao = Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                          Clas_Objetos.CO_Table_Regiao,
                                                          "`id` = " & Id_Region, "", Clas_Main.Integracao.BD_Falcon, False, False)

                ' The current situation id comes from the view row of the extension; the two reads
                ' below depend on it, so this call must stay before them.
                Id_Situacao_Ramal_Ligacao = Mod_Hand.Get_Value_Field_Table(Clas_Objetos.CO_Column_Id_Situacao_Ramal_Ligacao,
                                                                           Clas_Objetos.CO_View_Ramal_Ligacao,
                                                                           "`id` = " & Id_Call_Extension, "", Clas_Main.Integracao.BD_Falcon, False, False)

                ' Situation sigla and description are looked up by the id just read; with that id
                ' at 0 the where clause becomes "`id` = 0".
                Sg_Situacao_Ramal_Ligacao = Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                             Clas_Objetos.CO_Table_Situacao_Ramal_Ligacao,
                                                             "`id` = " & Id_Situacao_Ramal_Ligacao, "", Clas_Main.Integracao.BD_Falcon, False, False)

                Ds_Situacao_Ramal_Ligacao = Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                            Clas_Objetos.CO_Table_Situacao_Ramal_Ligacao,
                                                            "`id` = " & Id_Situacao_Ramal_Ligacao, "", Clas_Main.Integracao.BD_Falcon, False, False)



                'verificando se tem um material padrão para o ramal da fase e do neutro
                Id_Material_Fase = Mod_Hand.Get_Value_Field_Table("`id_material_almox_fase`",
                                                                    Clas_Objetos.CO_View_Ramal_Ligacao,
                                                                 "`id` = " & Id_Call_Extension, 0, Clas_Main.Integracao.BD_Falcon, False, False)
                ' Material texts come from the same view row as the ids above, so the id and text
                ' of each material stay paired.
                Sg_Material_Fase = Mod_Hand.Get_Value_Field_Table("`ds_material_almox_fase`",
                                                                  Clas_Objetos.CO_View_Ramal_Ligacao,
                                                                 "`id` = " & Id_Call_Extension, "", Clas_Main.Integracao.BD_Falcon, False, False)

                ' Neutral material id; a phase and neutral pair with equal ids is later reduced to
                ' a single entry for Add_Laudo.
                Id_Material_Neutro = Mod_Hand.Get_Value_Field_Table("`id_material_almox_neutro`",
                                                                    Clas_Objetos.CO_View_Ramal_Ligacao,
                                                                 "`id` = " & Id_Call_Extension, 0, Clas_Main.Integracao.BD_Falcon, False, False)

                Sg_Material_Neutro = Mod_Hand.Get_Value_Field_Table("`ds_material_almox_neutro`",
                                                                  Clas_Objetos.CO_View_Ramal_Ligacao,
                                                                 "`id` = " & Id_Call_Extension, "", Clas_Main.Integracao.BD_Falcon, False, False)


            End If

            'pegando dados de movimento do ramal de ligaçáo antigo
            If Id_Call_Extension_Old > 0 Then
                ' Old-extension block: everything the remove and replace rows and the laudo need
                ' about the outgoing extension is read here, only when Id_Call_Extension_Old > 0.
                Sg_Ramal_Old = Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                              Clas_Objetos.CO_Table_Ramal_Ligacao,
                                                              "`id` = " & Id_Call_Extension_Old, "", Clas_Main.Integracao.BD_Falcon, False, False)

                Ds_Ramal_Old = Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                               Clas_Objetos.CO_Table_Ramal_Ligacao,
                                                              "`id` = " & Id_Call_Extension_Old, "", Clas_Main.Integracao.BD_Falcon, False, False)

                ' Old reason texts keyed by Id_Type_Reason_Movement_old, read here so both remove
                ' and replace can copy them.
                Sg_Tipo_Motivo_Movimento_Old = Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                           Clas_Objetos.CO_Table_Tipo_Motivo_Movimento,
                                                           "`id` = " & Id_Type_Reason_Movement_old, "", Clas_Main.Integracao.BD_Falcon, False, False)

                Ds_Tipo_Motivo_Movimento_Old = Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                              Clas_Objetos.CO_Table_Tipo_Motivo_Movimento,
                                                              "`id` = " & Id_Type_Reason_Movement_old, "", Clas_Main.Integracao.BD_Falcon, False, False)

                ' Old region texts for Id_Region_Old, written only on the outgoing extension's
                ' row.
                Sg_Regiao_Old = Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                                Clas_Objetos.CO_Table_Regiao,
                                                              "`id` = " & Id_Region_Old, "", Clas_Main.Integracao.BD_Falcon, False, False)

                Ds_Regiao_Old = Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                               Clas_Objetos.CO_Table_Regiao,
                                                              "`id` = " & Id_Region_Old, "", Clas_Main.Integracao.BD_Falcon, False, False)


                ' Situation of the outgoing extension before it is retired; read now because
                ' Upd_Call_Extension_Situation later changes it.
                Id_Situacao_Ramal_Ligacao_Old = Mod_Hand.Get_Value_Field_Table(Clas_Objetos.CO_Column_Id_Situacao_Ramal_Ligacao,
                                                                 Clas_Objetos.CO_View_Ramal_Ligacao,
                                                                 "`id` = " & Id_Call_Extension_Old, "", Clas_Main.Integracao.BD_Falcon, False, False)

                ' Sigla and description of that prior situation, resolved through the id just
                ' read.
                Sg_Situacao_Ramal_Ligacao_Old = Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                               Clas_Objetos.CO_Table_Situacao_Ramal_Ligacao,
                                                               "`id` = " & Id_Situacao_Ramal_Ligacao_Old, "", Clas_Main.Integracao.BD_Falcon, False, False)

                ' Description of the prior situation, copied into ds_situacao_ramal_ligacao of the
                ' old row.
                Ds_Situacao_Ramal_Ligacao_Old = Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                               Clas_Objetos.CO_Table_Situacao_Ramal_Ligacao,
                                                               "`id` = " & Id_Situacao_Ramal_Ligacao_Old, "", Clas_Main.Integracao.BD_Falcon, False, False)

                ' Stored install date of the outgoing extension; the replace branch copies it into
                ' the old row, while remove writes NULL instead.
                Dt_Instalacao_Ramal = Mod_Hand.Get_Value_Field_Table("`dt_instalacao`",
                                                                     Clas_Objetos.CO_Table_Ramal_Ligacao,
                                                                     "`id` = " & Id_Call_Extension_Old, "", Clas_Main.Integracao.BD_Falcon, False, False)


                Id_Colaborador = Mod_Hand.Get_Value_Field_Table("`id`",
                                                              Clas_Objetos.CO_Table_Colaborador,
                                                              "`id_user` = " & Clas_Main.Usuario.Id, 0, Clas_Main.Integracao.BD_Falcon, False, False)


                ' Phase material of the outgoing extension, passed as the first element of the
                ' material arrays in Add_Laudo.
                Id_Material_Fase_Old = Mod_Hand.Get_Value_Field_Table("`id_material_almox_fase`",
                                                                    Clas_Objetos.CO_View_Ramal_Ligacao,
                                                                 "`id` = " & Id_Call_Extension_Old, 0, Clas_Main.Integracao.BD_Falcon, False, False)
                Sg_Material_Fase_Old = Mod_Hand.Get_Value_Field_Table("`ds_material_almox_fase`",
                                                                  Clas_Objetos.CO_View_Ramal_Ligacao,
                                                                 "`id` = " & Id_Call_Extension_Old, "", Clas_Main.Integracao.BD_Falcon, False, False)

                ' Neutral material of the outgoing extension. When it equals the phase id,
                ' Add_Laudo receives 0 and an empty text in its place.
                Id_Material_Neutro_Old = Mod_Hand.Get_Value_Field_Table("`id_material_almox_neutro`",
                                                                    Clas_Objetos.CO_View_Ramal_Ligacao,
                                                                 "`id` = " & Id_Call_Extension_Old, 0, Clas_Main.Integracao.BD_Falcon, False, False)

                Sg_Material_Neutro_Old = Mod_Hand.Get_Value_Field_Table("`ds_material_almox_neutro`",
                                                                 Clas_Objetos.CO_View_Ramal_Ligacao,
                                                                 "`id` = " & Id_Call_Extension_Old, "", Clas_Main.Integracao.BD_Falcon, False, False)

                ' Wire count and lengths read with a 0 default, passed positionally to Add_Laudo.
                Qtd_Fios_Pat = Mod_Hand.Get_Value_Field_Table("`qt_fios`",
                                                                 Clas_Objetos.CO_View_Ramal_Ligacao,
                                                                 "`id` = " & Id_Call_Extension_Old, 0, Clas_Main.Integracao.BD_Falcon, False, False)

                Vl_comprimento_Pat = Mod_Hand.Get_Value_Field_Table("`vl_comprimento`",
                                                                 Clas_Objetos.CO_View_Ramal_Ligacao,
                                                                 "`id` = " & Id_Call_Extension_Old, 0, Clas_Main.Integracao.BD_Falcon, False, False)

                ' Total length and extra length, also passed positionally to Add_Laudo in this
                ' order after Vl_comprimento_Pat.
                Vl_total_comprimento_Pat = Mod_Hand.Get_Value_Field_Table("`vl_total_comprimento`",
                                                                 Clas_Objetos.CO_View_Ramal_Ligacao,
                                                                 "`id` = " & Id_Call_Extension_Old, 0, Clas_Main.Integracao.BD_Falcon, False, False)

                Vl_comprimento_extra = Mod_Hand.Get_Value_Field_Table("`vl_comprimento_extra`",
                                                                 Clas_Objetos.CO_View_Ramal_Ligacao,
                                                                 "`id` = " & Id_Call_Extension_Old, 0, Clas_Main.Integracao.BD_Falcon, False, False)

                ' Kilogram totals for phase and neutral, the last two numeric arguments of
                ' Add_Laudo.
                Vl_Material_Almox_Kg_Fase = Mod_Hand.Get_Value_Field_Table("`vl_total_kg_fase`",
                                                                Clas_Objetos.CO_View_Ramal_Ligacao,
                                                             "`id` = " & Id_Call_Extension_Old, 0, Clas_Main.Integracao.BD_Falcon, False, False)

                Vl_Material_Almox_Kg_Neutro = Mod_Hand.Get_Value_Field_Table("`vl_total_kg_neutro`",
                                                                Clas_Objetos.CO_View_Ramal_Ligacao,
                                                             "`id` = " & Id_Call_Extension_Old, 0, Clas_Main.Integracao.BD_Falcon, False, False)

            End If

            'pegando os dados do pat e de suas ordens
            If Id_Pat > 0 Then
                ' PAT data is read only when Id_Pat > 0; the detail lookups below are nested
                ' inside, so detail ids without a PAT id produce empty order texts.
                Ds_Pat = Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                           Clas_Objetos.CO_Table_Pat,
                                                           "`id` = " & Id_Pat, "", Clas_Main.Integracao.BD_Falcon, False, False)

                If Id_Pat_Det > 0 Then
                    ' The detail table name is derived by stripping backticks from CO_Table_Pat
                    ' and appending "_det", and each detail row is matched on both its own id and
                    ' id_pat.
                    Modelo = Mod_Hand.Get_Value_Field_Table("`modelo_ordem_bd_vida`",
                                                           Clas_Objetos.CO_Table_Pat.Replace("`", "") & "_det",
                                                           "`id` = " & Id_Pat_Det & " AND " &
                                                           "`id_pat` = " & Id_Pat, "", Clas_Main.Integracao.BD_Falcon, False, False)

                    ' Order code of the incoming PAT detail line, from the same row as Modelo.
                    Ordem = Mod_Hand.Get_Value_Field_Table("`cod_ordem_bd_vida`",
                                                           Clas_Objetos.CO_Table_Pat.Replace("`", "") & "_det",
                                                           "`id` = " & Id_Pat_Det & " AND " &
                                                           "`id_pat` = " & Id_Pat, "", Clas_Main.Integracao.BD_Falcon, False, False)
                    ' Sub-order of the incoming detail line; the three reads together fill modelo,
                    ' ordem and sub_ordem of the new row.
                    Sub_Ordem = Mod_Hand.Get_Value_Field_Table("`sub_ordem_bd_vida`",
                                                               Clas_Objetos.CO_Table_Pat.Replace("`", "") & "_det",
                                                               "`id` = " & Id_Pat_Det & " AND " &
                                                               "`id_pat` = " & Id_Pat, "", Clas_Main.Integracao.BD_Falcon, False, False)
                End If

                ' Outgoing detail line, matched with Id_Pat_Det_Old but the same Id_Pat, so both
                ' lines must belong to one PAT. For example, Id_Pat = 0 with Id_Pat_Det_Old = 12
                ' writes id_pat_det 12 with empty order texts.
                If Id_Pat_Det_Old > 0 Then
                    Modelo_Old = Mod_Hand.Get_Value_Field_Table("`modelo_ordem_bd_vida`",
                                                           Clas_Objetos.CO_Table_Pat.Replace("`", "") & "_det",
                                                                 "`id` = " & Id_Pat_Det_Old & " AND " &
                                                                 "`id_pat` = " & Id_Pat, "", Clas_Main.Integracao.BD_Falcon, False, False)
                    ' Order code of the outgoing detail line, written to the old row's ordem
                    ' column.
                    Ordem_Old = Mod_Hand.Get_Value_Field_Table("`cod_ordem_bd_vida`",
                                                           Clas_Objetos.CO_Table_Pat.Replace("`", "") & "_det",
                                                               "`id` = " & Id_Pat_Det_Old & " AND " &
                                                               "`id_pat` = " & Id_Pat, "", Clas_Main.Integracao.BD_Falcon, False, False)
                    ' Sub-order of the outgoing detail line, written to the old row's sub_ordem
                    ' column.
                    Sub_Ordem_Old = Mod_Hand.Get_Value_Field_Table("`sub_ordem_bd_vida`",
                                                               Clas_Objetos.CO_Table_Pat.Replace("`", "") & "_det",
                                                                   "`id` = " & Id_Pat_Det_Old & " AND " &
                                                                   "`id_pat` = " & Id_Pat, "", Clas_Main.Integracao.BD_Falcon, False, False)


                End If
            End If

            ' Id_Situation is a String compared against the three CO_Rule_Mov_Eq constants; any
            ' other value falls through with no INSERT and ok still True.
            Select Case Id_Situation
                ' Install: one row for the incoming extension, then its situation is set to
                ' installed.
                Case Clas_Objetos.CO_Rule_Mov_Eq_Install
                    ' Incoming extensions are given movement type 1 in both install and replace;
                    ' its texts are read just below.
                    Id_Tipo_Eq_Movimento = 1
                    ' Sigla of movement type 1, stored in sg_tipo_eq_movimento of the install row.
                    Sg_Tipo_Eq_Movimento = Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                                Clas_Objetos.CO_Table_Tipo_Eq_Movimento,
                                                                "`id` = " & Id_Tipo_Eq_Movimento, "", Clas_Main.Integracao.BD_Falcon, False, False)

                    ' Description of movement type 1, stored next to its sigla.
                    Ds_Tipo_Eq_Movimento = Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                             Clas_Objetos.CO_Table_Tipo_Eq_Movimento,
                                                                 "`id` = " & Id_Tipo_Eq_Movimento, "", Clas_Main.Integracao.BD_Falcon, False, False)

                    'Inserindo dados de movimento do ramal de ligaçáo
                    Str_Query =
                        "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" &
                        Clas_Objetos.CO_Table_Ramal_Ligacao_Dmv.Replace("`", "") & "` SET " &
                        "  `dt_cadastro` = CURRENT_TIMESTAMP()" &
                        ", `id_ramal_ligacao` = " & Id_Call_Extension &
                        ", `sg_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Call_Extension, Sg_Ramal, True) &
                        ", `ds_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Call_Extension, Ds_Ramal, True) &
                        ", `id_un_consumidor` = " & Id_Un_Consumer &
                        ", `dt_movimento` = '" & Clas_Main.Set_Date_MySql(Date_Value_Install, True) & "'" &
                        ", `id_tipo_eq_movimento` = " & Id_Tipo_Eq_Movimento &
                        ", `sg_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Tipo_Eq_Movimento, Sg_Tipo_Eq_Movimento, True) &
                        ", `ds_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Tipo_Eq_Movimento, Ds_Tipo_Eq_Movimento, True) &
                        ", `id_tipo_motivo_movimento` = " & Id_Type_Reason_Movement &
                        ", `sg_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Type_Reason_Movement, Sg_Tipo_Motivo_Movimento, True) &
                        ", `ds_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Type_Reason_Movement, Ds_Tipo_Motivo_Movimento, True) &
                        ", `observacao` = '" & Clas_Main.Set_String_MySql(Observation, True) & "'" &
                        ", `validacao` = '" & Clas_Main.Set_String_MySql(Validacao, True) & "'" &
                        ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") &
                        ", `ds_pat` = " & Clas_Main.Set_String_MySql_Id(Id_Pat, Ds_Pat, False) &
                        ", `id_pat_det` = " & IIf(Id_Pat_Det > 0, Id_Pat_Det, "NULL") &
                        ", `modelo` = " & Clas_Main.Set_String_MySql_Id(Id_Pat_Det, Modelo, False) &
                        ", `ordem` = " & Clas_Main.Set_String_MySql_Id(Id_Pat_Det, Ordem, False) &
                        ", `sub_ordem` = " & Clas_Main.Set_String_MySql_Id(Id_Pat_Det, Sub_Ordem, False) &
                       ", `id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") &
                       ", `id_os_fatd` = " & IIf(Id_Protocolo > 0, Id_Protocolo, "NULL") &
                       ", `id_sub_os_fatd` = " & IIf(Id_Sub_Protocolo > 0, Id_Sub_Protocolo, "NULL") &
                        ", `id_regiao` = " & IIf(Id_Region > 0, Id_Region, "NULL") &
                        ", `sg_regiao` = " & Clas_Main.Set_String_MySql_Id(Id_Region, Sg_Regiao, True) &
                        ", `ds_regiao` = " & Clas_Main.Set_String_MySql_Id(Id_Region, Ds_Regiao, True) &
                        ", `id_tipo_situacao_dmv` = " & IIf(Mod_Business_Rules.Id_Type_Movement_Situation_Include > 0, Mod_Business_Rules.Id_Type_Movement_Situation_Include, "NULL") &
                        ", `sg_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Sg_Tipo_Situacao, True) &
                        ", `ds_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Ds_Tipo_Situacao, True) &
                        ", `id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") &
                        ", `ds_laudo_almox` = " & Clas_Main.Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) &
                        ", `id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") &
                        ", `ds_saida_almox` = " & Clas_Main.Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) &
                        ", `id_situacao_ramal_ligacao` = " & IIf(Id_Situacao_Ramal_Ligacao > 0, Id_Situacao_Ramal_Ligacao, "NULL") &
                        ", `sg_situacao_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Situacao_Ramal_Ligacao, Sg_Situacao_Ramal_Ligacao, True) &
                        ", `ds_situacao_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Situacao_Ramal_Ligacao, Ds_Situacao_Ramal_Ligacao, True) &
                        ", `dt_instalacao` = '" & Clas_Main.Set_Date_MySql(Date_Value_Install, True) & "'" &
                        ", `dt_retirado` = NULL" &
                        ", `id_material_almox_fase` = " & IIf(Id_Material_Fase > 0, Id_Material_Fase, "NULL") &
                        ", `ds_material_almox_fase` = " & Clas_Main.Set_String_MySql_Id(Id_Material_Fase, Sg_Material_Fase, True) &
                        ", `id_material_almox_neutro` = " & IIf(Id_Material_Neutro > 0, Id_Material_Neutro, "NULL") &
                        ", `ds_material_almox_neutro` = " & Clas_Main.Set_String_MySql_Id(Id_Material_Neutro, Sg_Material_Neutro, True) &
                        ", `ds_un_consumidor` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, Un_Consumidor, True) &
                        ", `zlc` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, zlc, True) &
                        ", `zona` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, zona, True) &
                        ", `livro` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, livro, True) &
                        ", `conta` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, conta, True) &
                        ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) &
                        ", `padrao` = 0" &
                        ", `ativo` = 1" & Mod_Head.Set_User_Table_Name("", "")
                    ' The install row gets Date_Value_Install in both dt_movimento and
                    ' dt_instalacao, NULL in dt_retirado, padrao 0 and ativo 1. ctrl_par is 1 when
                    ' Validacao has any non-blank character, so " ok " gives 1 and "" or "   "
                    ' gives 0. Validacao must not be Nothing, because Trim is called on it. Text
                    ' columns built by Set_String_MySql_Id are concatenated without surrounding
                    ' quotes, unlike observacao and validacao, which are quoted here.
                    Clas_MySQL.Adodb_Connection.Execute(Str_Query)
                    ' The situation update runs only after the INSERT has executed, and its result
                    ' becomes the whole return value of the install branch.
                    ok = Upd_Call_Extension_Situation(Id_Call_Extension, Mod_Business_Rules.Id_Call_Extension_Situation_Installed, Date_Value_Install, 0, False)

                ' Remove: one row for the outgoing extension, an optional retire update and a
                ' laudo. For example, an old reason id of 6 gives type 3 and laudo kind 2, and so
                ' does Deactive = True with any reason. An old reason id of 4 with Deactive =
                ' False gives type 2 and laudo kind 1.
                Case Clas_Objetos.CO_Rule_Mov_Eq_Remove

                    'faz a atualizaçáo do movimento para removido
                    If Id_Type_Reason_Movement_old = 6 Or Deactive Then
                        ' Type 3 also makes Add_Laudo receive 2 below.
                        Id_Tipo_Eq_Movimento_Old = 3
                    Else
                        ' Type 2 makes Add_Laudo receive 1 below.
                        Id_Tipo_Eq_Movimento_Old = 2

                    End If

                    'Fazendo a consulta de dodos de movimento do ramal de ligaçáo
                    Sg_Tipo_Eq_Movimento_Old = Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                                     Clas_Objetos.CO_Table_Tipo_Eq_Movimento,
                                                                         "`id` = " & Id_Tipo_Eq_Movimento_Old, "", Clas_Main.Integracao.BD_Falcon, False, False)

                    ' Texts for the chosen old movement type, read after the type is decided
                    ' because the id is only known here.
                    Ds_Tipo_Eq_Movimento_Old = Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                             Clas_Objetos.CO_Table_Tipo_Eq_Movimento,
                                                                 "`id` = " & Id_Tipo_Eq_Movimento_Old, "", Clas_Main.Integracao.BD_Falcon, False, False)


                    'Inserindo dados de movimento do ramal de ligaçáo antigo
                    Str_Query =
                        "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" &
                        Clas_Objetos.CO_Table_Ramal_Ligacao_Dmv.Replace("`", "") & "` SET " &
                        "  `dt_cadastro` = CURRENT_TIMESTAMP()" &
                        ", `id_ramal_ligacao` = " & Id_Call_Extension_Old &
                        ", `sg_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Call_Extension_Old, Sg_Ramal_Old, True) &
                        ", `ds_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Call_Extension_Old, Ds_Ramal_Old, True) &
                        ", `id_un_consumidor` = " & Id_Un_Consumer &
                        ", `dt_movimento` = '" & Clas_Main.Set_Date_MySql(Date_Value_Remove, True) & "'" &
                        ", `id_tipo_eq_movimento` = " & Id_Tipo_Eq_Movimento_Old &
                        ", `sg_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Tipo_Eq_Movimento_Old, Sg_Tipo_Eq_Movimento_Old, True) &
                        ", `ds_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Tipo_Eq_Movimento_Old, Ds_Tipo_Eq_Movimento_Old, True) &
                        ", `id_tipo_motivo_movimento` = " & Id_Type_Reason_Movement_old &
                        ", `sg_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Type_Reason_Movement_old, Sg_Tipo_Motivo_Movimento_Old, True) &
                        ", `ds_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Type_Reason_Movement_old, Ds_Tipo_Motivo_Movimento_Old, True) &
                        ", `observacao` = '" & Clas_Main.Set_String_MySql(Observation, True) & "'" &
                        ", `validacao` = '" & Clas_Main.Set_String_MySql(Validacao, True) & "'" &
                        ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") &
                        ", `ds_pat` = " & Clas_Main.Set_String_MySql_Id(Id_Pat, Ds_Pat, False) &
                        ", `id_pat_det` = " & IIf(Id_Pat_Det_Old > 0, Id_Pat_Det_Old, "NULL") &
                        ", `modelo` = " & Clas_Main.Set_String_MySql_Id(Id_Pat_Det_Old, Modelo_Old, False) &
                        ", `ordem` = " & Clas_Main.Set_String_MySql_Id(Id_Pat_Det_Old, Ordem_Old, False) &
                        ", `sub_ordem` = " & Clas_Main.Set_String_MySql_Id(Id_Pat_Det_Old, Sub_Ordem_Old, False) &
                       ", `id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") &
                       ", `id_os_fatd` = " & IIf(Id_Protocolo > 0, Id_Protocolo, "NULL") &
                       ", `id_sub_os_fatd` = " & IIf(Id_Sub_Protocolo > 0, Id_Sub_Protocolo, "NULL") &
                        ", `id_regiao` = " & IIf(Id_Region_Old > 0, Id_Region_Old, "NULL") &
                        ", `sg_regiao` = " & Clas_Main.Set_String_MySql_Id(Id_Region_Old, Sg_Regiao_Old, True) &
                        ", `ds_regiao` = " & Clas_Main.Set_String_MySql_Id(Id_Region_Old, Ds_Regiao_Old, True) &
                        ", `id_tipo_situacao_dmv` = " & IIf(Mod_Business_Rules.Id_Type_Movement_Situation_Include > 0, Mod_Business_Rules.Id_Type_Movement_Situation_Include, "NULL") &
                        ", `sg_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Sg_Tipo_Situacao, True) &
                        ", `ds_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Ds_Tipo_Situacao, True) &
                        ", `id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") &
                        ", `ds_laudo_almox` = " & Clas_Main.Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) &
                        ", `id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") &
                        ", `ds_saida_almox` = " & Clas_Main.Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) &
                        ", `id_situacao_ramal_ligacao` = " & IIf(Id_Situacao_Ramal_Ligacao_Old > 0, Id_Situacao_Ramal_Ligacao_Old, "NULL") &
                        ", `sg_situacao_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Situacao_Ramal_Ligacao_Old, Sg_Situacao_Ramal_Ligacao_Old, True) &
                        ", `ds_situacao_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Situacao_Ramal_Ligacao_Old, Ds_Situacao_Ramal_Ligacao_Old, True) &
                         ", `dt_instalacao` = NULL" &
                        ", `dt_retirado` = NULL" &
                        ", `id_material_almox_fase` = " & IIf(Id_Material_Fase_Old > 0, Id_Material_Fase_Old, "NULL") &
                        ", `ds_material_almox_fase` = " & Clas_Main.Set_String_MySql_Id(Id_Material_Fase_Old, Sg_Material_Fase_Old, True) &
                        ", `id_material_almox_neutro` = " & IIf(Id_Material_Neutro_Old > 0, Id_Material_Neutro_Old, "NULL") &
                        ", `ds_material_almox_neutro` = " & Clas_Main.Set_String_MySql_Id(Id_Material_Neutro_Old, Sg_Material_Neutro_Old, True) &
                        ", `ds_un_consumidor` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, Un_Consumidor, True) &
                         ", `zlc` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, zlc, True) &
                        ", `zona` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, zona, True) &
                        ", `livro` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, livro, True) &
                        ", `conta` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, conta, True) &
                        ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) &
                       ", `padrao` = 0" &
                        ", `ativo` = 1" & Mod_Head.Set_User_Table_Name("", "")
                    ' The removal row carries Date_Value_Remove as dt_movimento and NULL in both
                    ' dt_instalacao and dt_retirado, with the old region, situation, materials and
                    ' PAT detail Id_Pat_Det_Old.
                    Clas_MySQL.Adodb_Connection.Execute(Str_Query)
                    ' The new row's id is read straight after the INSERT, before any other
                    ' statement in this branch runs. Add_Laudo receives it with two-element
                    ' material arrays. For example, phase 15 and neutral 22 give {15, 22}, while
                    ' phase 15 and neutral 15 give {15, 0} with an empty second text.
                    Id_Call_Extension_Dmv = Mod_Hand.Get_Last_Insert_ID(Clas_Objetos.CO_Table_Ramal_Ligacao_Dmv, Clas_Main.Integracao.BD_Falcon)

                    ' The retire update runs only when Qtd_Uc is 1 or less, 0 included. For
                    ' example, Qtd_Uc = 3 leaves the old extension's situation untouched and ok
                    ' still True. The laudo below is filed in both cases, and its result does not
                    ' change ok.
                    If Qtd_Uc <= 1 Then
                        'atualiza o ramal de ligaçáo retirado
                        ok = Upd_Call_Extension_Situation(Id_Call_Extension_Old, Mod_Business_Rules.Id_Call_Extension_Situation_Retired, Date_Value_Remove, 0, False)
                    End If

                    'adicionando laudo de retirada do ramal

                    Add_Laudo(Clas_Objetos.CO_Table_Ramal_Ligacao_Dmv, Id_Call_Extension_Dmv, Date_Value_Remove, Id_Laudo_Almox, Ds_Laudo_Almox, Parecer, Validacao,
                               New Double() {Id_Material_Fase_Old, IIf(Id_Material_Fase_Old <> Id_Material_Neutro_Old, Id_Material_Neutro_Old, 0)},
                               New String() {Sg_Material_Fase_Old, IIf(Id_Material_Fase_Old <> Id_Material_Neutro_Old, Sg_Material_Neutro_Old, "")},
                                 IIf(Id_Tipo_Eq_Movimento_Old = 3, 2, 1),
                                Qtd_Fios_Pat, Vl_comprimento_Pat, Vl_total_comprimento_Pat, Vl_comprimento_extra,
                                Vl_Material_Almox_Kg_Fase, Vl_Material_Almox_Kg_Neutro, "", Validacao.Trim.Length > 0)

                ' Replace: the outgoing extension is handled exactly as in remove (row, optional
                ' retire, laudo), then a second row is inserted for the incoming extension and it
                ' is set to installed.
                Case Clas_Objetos.CO_Rule_Mov_Eq_Replace
                    ' The incoming extension gets movement type 1, as in install.
                    Id_Tipo_Eq_Movimento = 1
                    ' Sigla of movement type 1 for the second row of the replacement.
                    Sg_Tipo_Eq_Movimento = Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                               Clas_Objetos.CO_Table_Tipo_Eq_Movimento,
                                                               "`id` = " & Id_Tipo_Eq_Movimento, "", Clas_Main.Integracao.BD_Falcon, False, False)


                    ' Description of movement type 1 for the second row of the replacement.
                    Ds_Tipo_Eq_Movimento = Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                               Clas_Objetos.CO_Table_Tipo_Eq_Movimento,
                                                               "`id` = " & Id_Tipo_Eq_Movimento, "", Clas_Main.Integracao.BD_Falcon, False, False)

                    'procedimento de saida do equipamento
                    If Id_Type_Reason_Movement_old = 6 Or Deactive Then
                        ' Old type 3 also makes Add_Laudo receive 2, using the same rule as
                        ' remove.
                        Id_Tipo_Eq_Movimento_Old = 3
                    Else
                        ' Old type 2 makes Add_Laudo receive 1.
                        Id_Tipo_Eq_Movimento_Old = 2

                    End If

                    'Fazendo a consulta de dodos de movimento do ramal de ligaçáo
                    Sg_Tipo_Eq_Movimento_Old = Mod_Hand.Get_Value_Field_Table("`sigla`",
                                                                     Clas_Objetos.CO_Table_Tipo_Eq_Movimento,
                                                                         "`id` = " & Id_Tipo_Eq_Movimento_Old, "", Clas_Main.Integracao.BD_Falcon, False, False)

                    ' Texts for the old movement type chosen just above.
                    Ds_Tipo_Eq_Movimento_Old = Mod_Hand.Get_Value_Field_Table("`descricao`",
                                                             Clas_Objetos.CO_Table_Tipo_Eq_Movimento,
                                                                 "`id` = " & Id_Tipo_Eq_Movimento_Old, "", Clas_Main.Integracao.BD_Falcon, False, False)


                    'Inserindo dados de movimento do ramal de ligaçáo antigo
                    Str_Query =
                        "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" &
                        Clas_Objetos.CO_Table_Ramal_Ligacao_Dmv.Replace("`", "") & "` SET " &
                        "  `dt_cadastro` = CURRENT_TIMESTAMP()" &
                        ", `id_ramal_ligacao` = " & Id_Call_Extension_Old &
                        ", `sg_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Call_Extension_Old, Sg_Ramal_Old, True) &
                        ", `ds_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Call_Extension_Old, Ds_Ramal_Old, True) &
                        ", `id_un_consumidor` = " & Id_Un_Consumer &
                        ", `dt_movimento` = '" & Clas_Main.Set_Date_MySql(Date_Value_Remove, True) & "'" &
                        ", `id_tipo_eq_movimento` = " & Id_Tipo_Eq_Movimento_Old &
                        ", `sg_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Tipo_Eq_Movimento_Old, Sg_Tipo_Eq_Movimento_Old, True) &
                        ", `ds_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Tipo_Eq_Movimento_Old, Ds_Tipo_Eq_Movimento_Old, True) &
                        ", `id_tipo_motivo_movimento` = " & Id_Type_Reason_Movement_old &
                        ", `sg_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Type_Reason_Movement_old, Sg_Tipo_Motivo_Movimento_Old, True) &
                        ", `ds_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Type_Reason_Movement_old, Ds_Tipo_Motivo_Movimento_Old, True) &
                        ", `observacao` = '" & Clas_Main.Set_String_MySql(Observation, True) & "'" &
                        ", `validacao` = '" & Clas_Main.Set_String_MySql(Validacao, True) & "'" &
                        ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") &
                        ", `ds_pat` = " & Clas_Main.Set_String_MySql_Id(Id_Pat, Ds_Pat, False) &
                        ", `id_pat_det` = " & IIf(Id_Pat_Det_Old > 0, Id_Pat_Det_Old, "NULL") &
                        ", `modelo` = " & Clas_Main.Set_String_MySql_Id(Id_Pat_Det_Old, Modelo_Old, False) &
                        ", `ordem` = " & Clas_Main.Set_String_MySql_Id(Id_Pat_Det_Old, Ordem_Old, False) &
                        ", `sub_ordem` = " & Clas_Main.Set_String_MySql_Id(Id_Pat_Det_Old, Sub_Ordem_Old, False) &
                       ", `id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") &
                       ", `id_os_fatd` = " & IIf(Id_Protocolo > 0, Id_Protocolo, "NULL") &
                       ", `id_sub_os_fatd` = " & IIf(Id_Sub_Protocolo > 0, Id_Sub_Protocolo, "NULL") &
                        ", `id_regiao` = " & IIf(Id_Region_Old > 0, Id_Region_Old, "NULL") &
                        ", `sg_regiao` = " & Clas_Main.Set_String_MySql_Id(Id_Region_Old, Sg_Regiao_Old, True) &
                        ", `ds_regiao` = " & Clas_Main.Set_String_MySql_Id(Id_Region_Old, Ds_Regiao_Old, True) &
                        ", `id_tipo_situacao_dmv` = " & IIf(Mod_Business_Rules.Id_Type_Movement_Situation_Include > 0, Mod_Business_Rules.Id_Type_Movement_Situation_Include, "NULL") &
                        ", `sg_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Sg_Tipo_Situacao, True) &
                        ", `ds_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Ds_Tipo_Situacao, True) &
                        ", `id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") &
                        ", `ds_laudo_almox` = " & Clas_Main.Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) &
                        ", `id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") &
                        ", `ds_saida_almox` = " & Clas_Main.Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) &
                        ", `id_situacao_ramal_ligacao` = " & IIf(Id_Situacao_Ramal_Ligacao_Old > 0, Id_Situacao_Ramal_Ligacao_Old, "NULL") &
                        ", `sg_situacao_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Situacao_Ramal_Ligacao_Old, Sg_Situacao_Ramal_Ligacao_Old, True) &
                        ", `ds_situacao_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Situacao_Ramal_Ligacao_Old, Ds_Situacao_Ramal_Ligacao_Old, True) &
                       ", `dt_instalacao` = '" & Clas_Main.Set_Date_MySql(Dt_Instalacao_Ramal, True) & "'" &
                        ", `dt_retirado` = NULL" &
                        ", `id_material_almox_fase` = " & IIf(Id_Material_Fase_Old > 0, Id_Material_Fase_Old, "NULL") &
                        ", `ds_material_almox_fase` = " & Clas_Main.Set_String_MySql_Id(Id_Material_Fase_Old, Sg_Material_Fase_Old, True) &
                        ", `id_material_almox_neutro` = " & IIf(Id_Material_Neutro_Old > 0, Id_Material_Neutro_Old, "NULL") &
                        ", `ds_material_almox_neutro` = " & Clas_Main.Set_String_MySql_Id(Id_Material_Neutro_Old, Sg_Material_Neutro_Old, True) &
                        ", `ds_un_consumidor` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, Un_Consumidor, True) &
                         ", `zlc` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, zlc, True) &
                        ", `zona` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, zona, True) &
                        ", `livro` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, livro, True) &
                        ", `conta` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, conta, True) &
                        ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) &
                        ", `padrao` = 0" &
                        ", `ativo` = 1" & Mod_Head.Set_User_Table_Name("", "")
                    ' Unlike remove, this old row stores the extension's current install date from
                    ' Dt_Instalacao_Ramal in dt_instalacao; dt_movimento is Date_Value_Remove.
                    Clas_MySQL.Adodb_Connection.Execute(Str_Query)
                    ' Captured before the retire update and Add_Laudo run. The same id becomes
                    ' id_parent of the incoming row, which links the two halves of the
                    ' replacement.
                    Id_Call_Extension_Dmv = Mod_Hand.Get_Last_Insert_ID(Clas_Objetos.CO_Table_Ramal_Ligacao_Dmv, Clas_Main.Integracao.BD_Falcon)

                    ' Qtd_Uc of 2 or more skips the retire update, leaving ok True going into the
                    ' final AndAlso.
                    If Qtd_Uc <= 1 Then
                        'atualiza o ramal de ligaçáo retirado
                        ok = Upd_Call_Extension_Situation(Id_Call_Extension_Old, Mod_Business_Rules.Id_Call_Extension_Situation_Retired, Date_Value_Remove, 0, False)
                    End If

                    'adicionando laudo de retirada do ramal

                    Add_Laudo(Clas_Objetos.CO_Table_Ramal_Ligacao_Dmv, Id_Call_Extension_Dmv, Date_Value_Remove, Id_Laudo_Almox, Ds_Laudo_Almox, Parecer, Validacao,
                               New Double() {Id_Material_Fase_Old, IIf(Id_Material_Fase_Old <> Id_Material_Neutro_Old, Id_Material_Neutro_Old, 0)},
                               New String() {Sg_Material_Fase_Old, IIf(Id_Material_Fase_Old <> Id_Material_Neutro_Old, Sg_Material_Neutro_Old, "")},
                                 IIf(Id_Tipo_Eq_Movimento_Old = 3, 2, 1),
                                Qtd_Fios_Pat, Vl_comprimento_Pat, Vl_total_comprimento_Pat, Vl_comprimento_extra,
                               Vl_Material_Almox_Kg_Fase, Vl_Material_Almox_Kg_Neutro, "", Validacao.Trim.Length > 0)

                    'Inserindo dados de movimento do ramal de ligaçáo
                    Str_Query =
                        "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" &
                        Clas_Objetos.CO_Table_Ramal_Ligacao_Dmv.Replace("`", "") & "` SET " &
                        "  `dt_cadastro` = CURRENT_TIMESTAMP()" &
                        ", `id_parent` = " & Id_Call_Extension_Dmv &
                         ", `id_ramal_ligacao` = " & Id_Call_Extension &
                        ", `sg_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Call_Extension, Sg_Ramal, True) &
                        ", `ds_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Call_Extension, Ds_Ramal, True) &
                        ", `id_un_consumidor` = " & Id_Un_Consumer &
                        ", `dt_movimento` = '" & Clas_Main.Set_Date_MySql(Date_Value_Install, True) & "'" &
                        ", `id_tipo_eq_movimento` = " & Id_Tipo_Eq_Movimento &
                         ", `sg_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Tipo_Eq_Movimento, Sg_Tipo_Eq_Movimento, True) &
                        ", `ds_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Tipo_Eq_Movimento, Ds_Tipo_Eq_Movimento, True) &
                        ", `id_tipo_motivo_movimento` = " & Id_Type_Reason_Movement &
                        ", `sg_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Type_Reason_Movement, Sg_Tipo_Motivo_Movimento, True) &
                        ", `ds_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Id_Type_Reason_Movement, Ds_Tipo_Motivo_Movimento, True) &
                        ", `observacao` = '" & Clas_Main.Set_String_MySql(Observation, True) & "'" &
                        ", `validacao` = '" & Clas_Main.Set_String_MySql(Validacao, True) & "'" &
                        ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") &
                        ", `ds_pat` = " & Clas_Main.Set_String_MySql_Id(Id_Pat, Ds_Pat, False) &
                        ", `id_pat_det` = " & IIf(Id_Pat_Det > 0, Id_Pat_Det, "NULL") &
                        ", `modelo` = " & Clas_Main.Set_String_MySql_Id(Id_Pat_Det, Modelo, False) &
                        ", `ordem` = " & Clas_Main.Set_String_MySql_Id(Id_Pat_Det, Ordem, False) &
                        ", `sub_ordem` = " & Clas_Main.Set_String_MySql_Id(Id_Pat_Det, Sub_Ordem, False) &
                       ", `id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") &
                       ", `id_os_fatd` = " & IIf(Id_Protocolo > 0, Id_Protocolo, "NULL") &
                       ", `id_sub_os_fatd` = " & IIf(Id_Sub_Protocolo > 0, Id_Sub_Protocolo, "NULL") &
                        ", `id_regiao` = " & IIf(Id_Region > 0, Id_Region, "NULL") &
                        ", `sg_regiao` = " & Clas_Main.Set_String_MySql_Id(Id_Region, Sg_Regiao, True) &
                        ", `ds_regiao` = " & Clas_Main.Set_String_MySql_Id(Id_Region, Ds_Regiao, True) &
                        ", `id_tipo_situacao_dmv` = " & IIf(Mod_Business_Rules.Id_Type_Movement_Situation_Include > 0, Mod_Business_Rules.Id_Type_Movement_Situation_Include, "NULL") &
                        ", `sg_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Sg_Tipo_Situacao, True) &
                        ", `ds_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Mod_Business_Rules.Id_Type_Movement_Situation_Include, Ds_Tipo_Situacao, True) &
                        ", `id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") &
                        ", `ds_laudo_almox` = " & Clas_Main.Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) &
                        ", `id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") &
                        ", `ds_saida_almox` = " & Clas_Main.Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) &
                        ", `id_situacao_ramal_ligacao` = " & IIf(Id_Situacao_Ramal_Ligacao > 0, Id_Situacao_Ramal_Ligacao, "NULL") &
                        ", `sg_situacao_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Situacao_Ramal_Ligacao, Sg_Situacao_Ramal_Ligacao, True) &
                        ", `ds_situacao_ramal_ligacao` = " & Clas_Main.Set_String_MySql_Id(Id_Situacao_Ramal_Ligacao, Ds_Situacao_Ramal_Ligacao, True) &
                        ", `dt_instalacao` = NULL" &
                        ", `id_material_almox_fase` = " & IIf(Id_Material_Fase > 0, Id_Material_Fase, "NULL") &
                        ", `ds_material_almox_fase` = " & Clas_Main.Set_String_MySql_Id(Id_Material_Fase, Sg_Material_Fase, True) &
                        ", `id_material_almox_neutro` = " & IIf(Id_Material_Neutro > 0, Id_Material_Neutro, "NULL") &
                        ", `ds_material_almox_neutro` = " & Clas_Main.Set_String_MySql_Id(Id_Material_Neutro, Sg_Material_Neutro, True) &
                        ", `ds_un_consumidor` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, Un_Consumidor, True) &
                        ", `zlc` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, zlc, True) &
                        ", `zona` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, zona, True) &
                        ", `livro` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, livro, True) &
                        ", `conta` = " & Clas_Main.Set_String_MySql_Id(Id_Un_Consumer, conta, True) &
                        ", `dt_retirado` = NULL" &
                        ", `ctrl_par` = " & IIf(Validacao.Trim.Length > 0, 1, 0) &
                        ", `padrao` = 0" &
                        ", `ativo` = 1" & Mod_Head.Set_User_Table_Name("", "")
                    ' The incoming row references the old row through id_parent and stores
                    ' Date_Value_Install as dt_movimento, with NULL dt_instalacao and dt_retirado.
                    ' It also uses the incoming region, situation, materials and PAT detail
                    ' Id_Pat_Det. It is executed after the laudo has been filed.
                    Clas_MySQL.Adodb_Connection.Execute(Str_Query)

                    ' In the replace branch the caller gets True only when both this update and
                    ' the retire update above succeed.
                    ok = Upd_Call_Extension_Situation(Id_Call_Extension, Mod_Business_Rules.Id_Call_Extension_Situation_Installed, Date_Value_Install, 0, False) AndAlso ok
            End Select

            ' Assigning the function name sets the value returned at the end of the function.
            Add_Call_Extension_Dmv = ok

        Catch ex As Exception
            ' The latest ADODB provider error is preferred over the .NET message when the
            ' connection holds any. Nothing in this function rolls back statements that already
            ' ran, so rows inserted before the failure stay in place.
            If Clas_MySQL.Adodb_Connection.Errors.Count > 0 Then
                MessageBox.Show("Erro: " & Clas_MySQL.Adodb_Connection.Errors(Clas_MySQL.Adodb_Connection.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                ' Without provider errors, the exception's own message is shown, for example from
                ' a failed lookup or conversion.
                MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' Any caught exception turns the result into False after the message has been shown.
            Add_Call_Extension_Dmv = False
        End Try
        ' Returns ok from the Try path or False from the Catch path.
        Return Add_Call_Extension_Dmv
    End Function

End Module
