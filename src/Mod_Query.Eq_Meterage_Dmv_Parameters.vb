' Records a meter movement (DMV) in the eq_medidor_dmv table as up to two linked rows: one for the
' old meter and one for the new meter. Add_Eq_Meterage_Dmv builds each row as a MySQL INSERT ...
' SET string and runs it on the shared ADODB connection in Clas_MySQL. It then changes that
' meter's situation through Upd_Eq_Meterage_Situation. The old meter's row is written first, so
' its generated id can be stored as id_parent of the new meter's row; only the old side also
' records a report through Add_Laudo. The function returns the result of the last situation
' update, or False after an error, which it reports in a message box.
Imports System.Data.OleDb
Imports ADODB.Connection
Imports System.Data.SqlClient
Imports ADODB
Imports Falcon_Sup

Partial Public Module Mod_Query

#Region "Definition - Table eq_medidor_dmv"
    ''' <summary>
    ''' Add or update equipment measurement.
    ''' </summary>
    ''' <param name="Dmv_Parameters_Old">Parameters data of original </param>
    ''' <param name="Dmv_Parameters_New">Parameters data of DMV </param>
    ''' <remarks>
    ''' Created  : 01/06/2012 16:21
    ''' </remarks>
    Public Function Add_Eq_Meterage_Dmv(Dmv_Parameters_Old As Clas_Dmv.Dmv_Parameters, _
                                        Dmv_Parameters_New As Clas_Dmv.Dmv_Parameters) As Boolean

        ' Database id of the row written for the old meter. It stays 0 when no old row is written,
        ' and the new row then gets id_parent = 0.
        Dim Id_Parent As Double = 0
        ' Takes the result of the last Upd_Eq_Meterage_Situation call. It starts True, so a call
        ' where neither parameter set qualifies (both are Nothing or have Id_Table <= 0) returns
        ' True without touching the database.
        Dim Deactivates As Boolean = True
        Dim Sql As String = String.Empty

        ' Both steps run inside one Try. A failure in the new-meter step therefore comes after the
        ' old meter's row and situation change have already been executed.
        Try


            '-> Incluir dados para alterar situação do medidor quando for um DMV
            ' de retirada, ou investigação ou fiscalização.
            If Not IsNothing(Dmv_Parameters_Old) Then
                ' An Id_Table of zero or below skips the whole old-meter step, including its
                ' INSERT, its situation change and its report.
                If Dmv_Parameters_Old.Id_Table > 0 Then

                    ' Any backtick is removed from the database and table names so that neither
                    ' name can close its backtick-quoted identifier early.
                    Sql = "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & _
                                      "`.`" & Clas_Objetos.CO_Table_Eq_Medidor_Dmv.Replace("`", "") & "` SET " & vbCrLf

                    ' The statement uses MySQL's INSERT ... SET form, so each column is one "name
                    ' = value" line. The first line has no leading comma and every later line
                    ' starts with ", ", which any added column must follow. vbCrLf only lays out
                    ' the text.
                    Sql &= "  `dt_cadastro` = CURRENT_TIMESTAMP()" & vbCrLf
                    ' The old meter's row is always a root row: id_parent is fixed at 0 here, and
                    ' this row's own id later becomes the parent of the new meter's row.
                    Sql &= ", `id_parent` = 0" & vbCrLf
                    Sql &= ", `id_eq_medidor` = " & Dmv_Parameters_Old.Id_Table & vbCrLf
                    ' Set_String_MySql_Id receives an id together with the text. Each sg_/ds_
                    ' column below is therefore built from its text plus the matching id column's
                    ' value, and the result is placed without added quotes.
                    Sql &= ", `sg_eq_medidor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Table, Dmv_Parameters_Old.Sg_Table, True) & vbCrLf
                    Sql &= ", `ds_eq_medidor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Table, Dmv_Parameters_Old.Ds_Table, True) & vbCrLf
                    ' Id columns follow one rule: a value above 0 is written as a number, and
                    ' anything else as SQL NULL. For example, Id_Unity = 0 gives
                    ' `id_un_consumidor` = NULL, and 57 gives = 57.
                    Sql &= ", `id_un_consumidor` = " & IIf(Dmv_Parameters_Old.Id_Unity > 0, Dmv_Parameters_Old.Id_Unity, "NULL") & vbCrLf
                    Sql &= ", `ds_un_consumidor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Table, IIf(IsNothing(Dmv_Parameters_Old.Ds_Unity), "", Dmv_Parameters_Old.Ds_Unity), True) & vbCrLf
                    ' dt_movimento is always written, with the text from Set_Date_MySql placed
                    ' between single quotes.
                    Sql &= ", `dt_movimento` = '" & Clas_Main.Set_Date_MySql(Dmv_Parameters_Old.Dt_Moviment, True) & "'" & vbCrLf
                    Sql &= ", `id_tipo_eq_movimento` = " & IIf(Dmv_Parameters_Old.Id_Type_Eq_Movement > 0, Dmv_Parameters_Old.Id_Type_Eq_Movement, "NULL") & vbCrLf
                    Sql &= ", `sg_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Type_Eq_Movement, IIf(IsNothing(Dmv_Parameters_Old.Sg_Type_Eq_Movement), "", Dmv_Parameters_Old.Sg_Type_Eq_Movement), True) & vbCrLf
                    Sql &= ", `ds_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Type_Eq_Movement, IIf(IsNothing(Dmv_Parameters_Old.Ds_Type_Eq_Movement), "", Dmv_Parameters_Old.Ds_Type_Eq_Movement), True) & vbCrLf
                    Sql &= ", `id_tipo_motivo_movimento` = " & IIf(Dmv_Parameters_Old.Id_Type_Motive_Moviment > 0, Dmv_Parameters_Old.Id_Type_Motive_Moviment, "NULL") & vbCrLf
                    Sql &= ", `sg_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Type_Motive_Moviment, IIf(IsNothing(Dmv_Parameters_Old.Sg_Type_Motive_Moviment), "", Dmv_Parameters_Old.Sg_Type_Motive_Moviment), True) & vbCrLf
                    Sql &= ", `ds_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Type_Motive_Moviment, IIf(IsNothing(Dmv_Parameters_Old.Ds_Type_Motive_Moviment), "", Dmv_Parameters_Old.Ds_Type_Motive_Moviment), True) & vbCrLf
                    ' observacao and validacao are always quoted strings and never NULL. A Nothing
                    ' value becomes an empty string before Set_String_MySql is called.
                    Sql &= ", `observacao` = '" & Clas_Main.Set_String_MySql(IIf(IsNothing(Dmv_Parameters_Old.Observation), "", Dmv_Parameters_Old.Observation), True) & "'" & vbCrLf
                    Sql &= ", `validacao` = '" & Clas_Main.Set_String_MySql(IIf(IsNothing(Dmv_Parameters_Old.Validation), "", Dmv_Parameters_Old.Validation), True) & "'" & vbCrLf
                    ' ds_pat, modelo, ordem, sub_ordem and ds_material_almox pass False as the
                    ' last argument to Set_String_MySql_Id, while the other sg/ds columns pass
                    ' True.
                    Sql &= ", `id_pat` = " & IIf(Dmv_Parameters_Old.Id_Pat > 0, Dmv_Parameters_Old.Id_Pat, "NULL") & vbCrLf
                    Sql &= ", `ds_pat` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Pat, IIf(IsNothing(Dmv_Parameters_Old.Ds_Pat), "", Dmv_Parameters_Old.Ds_Pat), False) & vbCrLf
                    Sql &= ", `id_pat_det` = " & IIf(Dmv_Parameters_Old.Id_Pat_Det > 0, Dmv_Parameters_Old.Id_Pat_Det, "NULL") & vbCrLf
                    Sql &= ", `modelo` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Pat_Det, IIf(IsNothing(Dmv_Parameters_Old.Pat_Model), "", Dmv_Parameters_Old.Pat_Model), False) & vbCrLf
                    Sql &= ", `ordem` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Pat_Det, IIf(IsNothing(Dmv_Parameters_Old.Pat_Orden), "", Dmv_Parameters_Old.Pat_Orden), False) & vbCrLf
                    Sql &= ", `sub_ordem` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Pat_Det, IIf(IsNothing(Dmv_Parameters_Old.Pat_Sub_Orden), "", Dmv_Parameters_Old.Pat_Sub_Orden), False) & vbCrLf
                    Sql &= ", `id_prj` = " & IIf(Dmv_Parameters_Old.Id_Prj > 0, Dmv_Parameters_Old.Id_Prj, "NULL") & vbCrLf
                    Sql &= ", `sg_prj` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Prj, IIf(IsNothing(Dmv_Parameters_Old.Sg_Prj), "", Dmv_Parameters_Old.Sg_Prj), True) & vbCrLf
                    Sql &= ", `ds_prj` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Prj, IIf(IsNothing(Dmv_Parameters_Old.Ds_Prj), "", Dmv_Parameters_Old.Ds_Prj), True) & vbCrLf
                    ' The service-order values Id_Sequence_Os, Protocol and SubProtocol go to
                    ' id_seq_fatd, id_os_fatd and id_sub_os_fatd, each under the same
                    ' above-zero-or-NULL rule.
                    Sql &= ", `id_seq_fatd` = " & IIf(Dmv_Parameters_Old.Id_Sequence_Os > 0, Dmv_Parameters_Old.Id_Sequence_Os, "NULL") & vbCrLf
                    Sql &= ", `id_os_fatd` = " & IIf(Dmv_Parameters_Old.Protocol > 0, Dmv_Parameters_Old.Protocol, "NULL") & vbCrLf
                    Sql &= ", `id_sub_os_fatd` = " & IIf(Dmv_Parameters_Old.SubProtocol > 0, Dmv_Parameters_Old.SubProtocol, "NULL") & vbCrLf
                    Sql &= ", `id_regiao` = " & IIf(Dmv_Parameters_Old.Id_Region > 0, Dmv_Parameters_Old.Id_Region, "NULL") & vbCrLf
                    Sql &= ", `sg_regiao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Region, IIf(IsNothing(Dmv_Parameters_Old.Sg_Region), "", Dmv_Parameters_Old.Sg_Region), True) & vbCrLf
                    Sql &= ", `ds_regiao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Region, IIf(IsNothing(Dmv_Parameters_Old.Ds_Region), "", Dmv_Parameters_Old.Ds_Region), True) & vbCrLf
                    Sql &= ", `id_tipo_situacao_dmv` = " & IIf(Dmv_Parameters_Old.Id_Type_Situation_Dmv > 0, Dmv_Parameters_Old.Id_Type_Situation_Dmv, "NULL") & vbCrLf
                    Sql &= ", `sg_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Type_Situation_Dmv, IIf(IsNothing(Dmv_Parameters_Old.Sg_Type_Situation_Dmv), "", Dmv_Parameters_Old.Sg_Type_Situation_Dmv), True) & vbCrLf
                    Sql &= ", `ds_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Type_Situation_Dmv, IIf(IsNothing(Dmv_Parameters_Old.Ds_Type_Situation_Dmv), "", Dmv_Parameters_Old.Ds_Type_Situation_Dmv), True) & vbCrLf
                    Sql &= ", `id_laudo_almox` = " & IIf(Dmv_Parameters_Old.Id_Report_Warehouse > 0, Dmv_Parameters_Old.Id_Report_Warehouse, "NULL") & vbCrLf
                    Sql &= ", `ds_laudo_almox` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Report_Warehouse, IIf(IsNothing(Dmv_Parameters_Old.Ds_Report_Warehouse), "", Dmv_Parameters_Old.Ds_Report_Warehouse), True) & vbCrLf
                    Sql &= ", `id_saida_almox` = " & IIf(Dmv_Parameters_Old.Id_Out_Warehouse > 0, Dmv_Parameters_Old.Id_Out_Warehouse, "NULL") & vbCrLf
                    Sql &= ", `ds_saida_almox` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Out_Warehouse, IIf(IsNothing(Dmv_Parameters_Old.Ds_Out_Warehouse), "", Dmv_Parameters_Old.Ds_Out_Warehouse), True) & vbCrLf
                    Sql &= ", `id_situacao_eq_medidor` = " & IIf(Dmv_Parameters_Old.Id_Situation_Table > 0, Dmv_Parameters_Old.Id_Situation_Table, "NULL") & vbCrLf
                    Sql &= ", `sg_situacao_eq_medidor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Situation_Table, IIf(IsNothing(Dmv_Parameters_Old.Sg_Situation_Table), "", Dmv_Parameters_Old.Sg_Situation_Table), True) & vbCrLf
                    Sql &= ", `ds_situacao_eq_medidor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Situation_Table, IIf(IsNothing(Dmv_Parameters_Old.Ds_Situation_Table), "", Dmv_Parameters_Old.Ds_Situation_Table), True) & vbCrLf
                    ' A date whose day is on or before 1/1/1900, such as an unset Date, leaves
                    ' dt_instalacao out of the SET list rather than writing it. The same applies
                    ' to dt_retirado on the next line.
                    Sql &= IIf(Dmv_Parameters_Old.Dt_Install.Date > #1/1/1900#, ", `dt_instalacao` = '" & Clas_Main.Set_Date_MySql(Dmv_Parameters_Old.Dt_Install, True) & "'" & vbCrLf, "")
                    Sql &= IIf(Dmv_Parameters_Old.Dt_Retired.Date > #1/1/1900#, ", `dt_retirado` = '" & Clas_Main.Set_Date_MySql(Dmv_Parameters_Old.Dt_Retired, True) & "'" & vbCrLf, "")
                    Sql &= ", `id_material_almox` = " & IIf(Dmv_Parameters_Old.Id_Material_Warehouse > 0, Dmv_Parameters_Old.Id_Material_Warehouse, "NULL") & vbCrLf
                    Sql &= ", `ds_material_almox` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_Old.Id_Material_Warehouse, IIf(IsNothing(Dmv_Parameters_Old.Ds_Material_Warehouse), "", Dmv_Parameters_Old.Ds_Material_Warehouse), False) & vbCrLf
                    ' zlc joins zone, book and account with no separator, treating Nothing as an
                    ' empty string. Each part has backslashes doubled and single quotes doubled
                    ' first. For example, "01", "23" and "4567" give '01234567', and O'x becomes
                    ' O''x inside the quotes.
                    Sql &= ", `zlc` = '" & CStr(IIf(Not IsNothing(Dmv_Parameters_Old.Identifier_Zone), Dmv_Parameters_Old.Identifier_Zone, "")).Replace("\", "\\").Replace("'", "''") & _
                                           CStr(IIf(Not IsNothing(Dmv_Parameters_Old.Identifier_Book), Dmv_Parameters_Old.Identifier_Book, "")).Replace("\", "\\").Replace("'", "''") & _
                                           CStr(IIf(Not IsNothing(Dmv_Parameters_Old.Identifier_Account), Dmv_Parameters_Old.Identifier_Account, "")).Replace("\", "\\").Replace("'", "''") & "'" & vbCrLf
                    ' zona, livro and conta keep the three parts apart. Unlike in zlc, a Nothing
                    ' part becomes SQL NULL here, while an empty string is still written as ''.
                    Sql &= ", `zona` = " & If(IsNothing(Dmv_Parameters_Old.Identifier_Zone), "NULL", "'" & Dmv_Parameters_Old.Identifier_Zone.Replace("\", "\\").Replace("'", "''") & "'") & vbCrLf
                    Sql &= ", `livro` = " & If(IsNothing(Dmv_Parameters_Old.Identifier_Book), "NULL", "'" & Dmv_Parameters_Old.Identifier_Book.Replace("\", "\\").Replace("'", "''") & "'") & vbCrLf
                    Sql &= ", `conta` = " & If(IsNothing(Dmv_Parameters_Old.Identifier_Account), "NULL", "'" & Dmv_Parameters_Old.Identifier_Account.Replace("\", "\\").Replace("'", "''") & "'") & vbCrLf
                    ' ctrl_par is 1 only when Validation has non-blank text. For example, "  "
                    ' trims to length 0 and gives 0, while "OK" gives 1. The same test decides the
                    ' last argument passed to Add_Laudo.
                    Sql &= ", `ctrl_par` = " & IIf(IIf(IsNothing(Dmv_Parameters_Old.Validation), "", Dmv_Parameters_Old.Validation).Trim.Length > 0, 1, 0) & vbCrLf

                    ' Every row written here gets padrao = 0 and ativo = 1.
                    Sql &= ", `padrao` = 0" & vbCrLf
                    Sql &= ", `ativo` = 1" & vbCrLf
                    ' Set_User_Table_Name is called with two empty strings, and its returned text
                    ' is appended as the last part of the SET list, after ativo.
                    Sql &= Set_User_Table_Name("", "")

                    ' Execute runs the text directly on the shared ADODB connection. An error here
                    ' jumps to the Catch, so no id is read and no situation change is made for
                    ' this meter.
                    Clas_MySQL.Adodb_Connection.Execute(Sql)

                    'Gerar Parent ID caso esteja vazio
                    If Id_Parent = 0 Then
                        ' Id_Parent is always 0 at this point, so the id of the row just inserted
                        ' is always fetched. The read comes straight after the INSERT, before
                        ' Upd_Eq_Meterage_Situation and Add_Laudo run, so no other write from this
                        ' function comes between them.
                        Id_Parent = Get_Last_Insert_ID(Clas_Objetos.CO_Table_Eq_Medidor_Dmv, Clas_Main.Integracao.BD_Falcon)
                    End If

                    ' The old meter's Deactivates flag picks its new situation: True gives
                    ' Id_Eq_Meterage_Situation_Deactive, and False gives
                    ' Id_Eq_Meterage_Situation_In_Warehouse. The following Add_Laudo call passes
                    ' Id_Parent, the material id and text as one-element arrays, 2 when
                    ' Id_Type_Eq_Movement is 3 and 1 otherwise, and True only when Validation has
                    ' non-blank text.
                    Deactivates = Upd_Eq_Meterage_Situation(Dmv_Parameters_Old.Id_Table, _
                                                            IIf(Dmv_Parameters_Old.Deactivates, Id_Eq_Meterage_Situation_Deactive, Id_Eq_Meterage_Situation_In_Warehouse), _
                                                            Dmv_Parameters_Old.Dt_Moviment, 0, False)

                    'Incluir dados de Laudo
                    Add_Laudo(Clas_Objetos.CO_Table_Eq_Medidor_Dmv, _
                           Id_Parent, Dmv_Parameters_Old.Dt_Moviment, Dmv_Parameters_Old.Id_Report_Warehouse, Dmv_Parameters_Old.Ds_Report_Warehouse, "", Dmv_Parameters_Old.Validation, _
                           New Double() {Dmv_Parameters_Old.Id_Material_Warehouse}, _
                           New String() {Dmv_Parameters_Old.Ds_Material_Warehouse}, IIf(Dmv_Parameters_Old.Id_Type_Eq_Movement = 3, 2, 1), 0, 0, 0, 0, 0, 0, Dmv_Parameters_Old.Sg_Table, _
                           (Dmv_Parameters_Old.Validation IsNot Nothing AndAlso Dmv_Parameters_Old.Validation.Trim.Length > 0))
                End If
            End If
            '<--

            '-> Incluir dados para alterar situação do medidor quando for um DMV
            ' de incluir.
            If Not IsNothing(Dmv_Parameters_New) Then
                ' The new-meter step does not depend on the old one. Only this parameter set's
                ' Id_Table decides whether it runs.
                If Dmv_Parameters_New.Id_Table > 0 Then

                    ' Same column list and value rules as the old-meter INSERT, so the two rows
                    ' have the same shape as long as both statements are kept in step.
                    Sql = "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & _
                        "`.`" & Clas_Objetos.CO_Table_Eq_Medidor_Dmv.Replace("`", "") & "` SET " & vbCrLf

                    Sql &= "  `dt_cadastro` = CURRENT_TIMESTAMP()" & vbCrLf
                    ' Links this row to the old meter's row. For example, if the old INSERT
                    ' produced id 812, this writes `id_parent` = 812; with no old row it writes 0.
                    Sql &= ", `id_parent` = " & Id_Parent & vbCrLf
                    Sql &= ", `id_eq_medidor` = " & Dmv_Parameters_New.Id_Table & vbCrLf
                    Sql &= ", `sg_eq_medidor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Table, Dmv_Parameters_New.Sg_Table, True) & vbCrLf
                    Sql &= ", `ds_eq_medidor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Table, Dmv_Parameters_New.Ds_Table, True) & vbCrLf
                    Sql &= ", `id_un_consumidor` = " & IIf(Dmv_Parameters_New.Id_Unity > 0, Dmv_Parameters_New.Id_Unity, "NULL") & vbCrLf
                    Sql &= ", `ds_un_consumidor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Table, IIf(IsNothing(Dmv_Parameters_New.Ds_Unity), "", Dmv_Parameters_New.Ds_Unity), True) & vbCrLf
                    Sql &= ", `dt_movimento` = '" & Clas_Main.Set_Date_MySql(Dmv_Parameters_New.Dt_Moviment, True) & "'" & vbCrLf
                    Sql &= ", `id_tipo_eq_movimento` = " & IIf(Dmv_Parameters_New.Id_Type_Eq_Movement > 0, Dmv_Parameters_New.Id_Type_Eq_Movement, "NULL") & vbCrLf
                    Sql &= ", `sg_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Type_Eq_Movement, IIf(IsNothing(Dmv_Parameters_New.Sg_Type_Eq_Movement), "", Dmv_Parameters_New.Sg_Type_Eq_Movement), True) & vbCrLf
                    Sql &= ", `ds_tipo_eq_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Type_Eq_Movement, IIf(IsNothing(Dmv_Parameters_New.Ds_Type_Eq_Movement), "", Dmv_Parameters_New.Ds_Type_Eq_Movement), True) & vbCrLf
                    Sql &= ", `id_tipo_motivo_movimento` = " & IIf(Dmv_Parameters_New.Id_Type_Motive_Moviment > 0, Dmv_Parameters_New.Id_Type_Motive_Moviment, "NULL") & vbCrLf
                    Sql &= ", `sg_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Type_Motive_Moviment, IIf(IsNothing(Dmv_Parameters_New.Sg_Type_Motive_Moviment), "", Dmv_Parameters_New.Sg_Type_Motive_Moviment), True) & vbCrLf
                    Sql &= ", `ds_tipo_motivo_movimento` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Type_Motive_Moviment, IIf(IsNothing(Dmv_Parameters_New.Ds_Type_Motive_Moviment), "", Dmv_Parameters_New.Ds_Type_Motive_Moviment), True) & vbCrLf
                    Sql &= ", `observacao` = '" & Clas_Main.Set_String_MySql(IIf(IsNothing(Dmv_Parameters_New.Observation), "", Dmv_Parameters_New.Observation), True) & "'" & vbCrLf
                    Sql &= ", `validacao` = '" & Clas_Main.Set_String_MySql(IIf(IsNothing(Dmv_Parameters_New.Validation), "", Dmv_Parameters_New.Validation), True) & "'" & vbCrLf
                    Sql &= ", `id_pat` = " & IIf(Dmv_Parameters_New.Id_Pat > 0, Dmv_Parameters_New.Id_Pat, "NULL") & vbCrLf
                    Sql &= ", `ds_pat` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Pat, IIf(IsNothing(Dmv_Parameters_New.Ds_Pat), "", Dmv_Parameters_New.Ds_Pat), False) & vbCrLf
                    Sql &= ", `id_pat_det` = " & IIf(Dmv_Parameters_New.Id_Pat_Det > 0, Dmv_Parameters_New.Id_Pat_Det, "NULL") & vbCrLf
                    Sql &= ", `modelo` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Pat_Det, IIf(IsNothing(Dmv_Parameters_New.Pat_Model), "", Dmv_Parameters_New.Pat_Model), False) & vbCrLf
                    Sql &= ", `ordem` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Pat_Det, IIf(IsNothing(Dmv_Parameters_New.Pat_Orden), "", Dmv_Parameters_New.Pat_Orden), False) & vbCrLf
                    Sql &= ", `sub_ordem` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Pat_Det, IIf(IsNothing(Dmv_Parameters_New.Pat_Sub_Orden), "", Dmv_Parameters_New.Pat_Sub_Orden), False) & vbCrLf
                    Sql &= ", `id_prj` = " & IIf(Dmv_Parameters_New.Id_Prj > 0, Dmv_Parameters_New.Id_Prj, "NULL") & vbCrLf
                    Sql &= ", `sg_prj` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Prj, IIf(IsNothing(Dmv_Parameters_New.Sg_Prj), "", Dmv_Parameters_New.Sg_Prj), True) & vbCrLf
                    Sql &= ", `ds_prj` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Prj, IIf(IsNothing(Dmv_Parameters_New.Ds_Prj), "", Dmv_Parameters_New.Ds_Prj), True) & vbCrLf
                    Sql &= ", `id_seq_fatd` = " & IIf(Dmv_Parameters_New.Id_Sequence_Os > 0, Dmv_Parameters_New.Id_Sequence_Os, "NULL") & vbCrLf
                    Sql &= ", `id_os_fatd` = " & IIf(Dmv_Parameters_New.Protocol > 0, Dmv_Parameters_New.Protocol, "NULL") & vbCrLf
                    Sql &= ", `id_sub_os_fatd` = " & IIf(Dmv_Parameters_New.SubProtocol > 0, Dmv_Parameters_New.SubProtocol, "NULL") & vbCrLf
                    Sql &= ", `id_regiao` = " & IIf(Dmv_Parameters_New.Id_Region > 0, Dmv_Parameters_New.Id_Region, "NULL") & vbCrLf
                    Sql &= ", `sg_regiao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Region, IIf(IsNothing(Dmv_Parameters_New.Sg_Region), "", Dmv_Parameters_New.Sg_Region), True) & vbCrLf
                    Sql &= ", `ds_regiao` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Region, IIf(IsNothing(Dmv_Parameters_New.Ds_Region), "", Dmv_Parameters_New.Ds_Region), True) & vbCrLf
                    Sql &= ", `id_tipo_situacao_dmv` = " & IIf(Dmv_Parameters_New.Id_Type_Situation_Dmv > 0, Dmv_Parameters_New.Id_Type_Situation_Dmv, "NULL") & vbCrLf
                    Sql &= ", `sg_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Type_Situation_Dmv, IIf(IsNothing(Dmv_Parameters_New.Sg_Type_Situation_Dmv), "", Dmv_Parameters_New.Sg_Type_Situation_Dmv), True) & vbCrLf
                    Sql &= ", `ds_tipo_situacao_dmv` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Type_Situation_Dmv, IIf(IsNothing(Dmv_Parameters_New.Ds_Type_Situation_Dmv), "", Dmv_Parameters_New.Ds_Type_Situation_Dmv), True) & vbCrLf
                    Sql &= ", `id_laudo_almox` = " & IIf(Dmv_Parameters_New.Id_Report_Warehouse > 0, Dmv_Parameters_New.Id_Report_Warehouse, "NULL") & vbCrLf
                    Sql &= ", `ds_laudo_almox` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Report_Warehouse, IIf(IsNothing(Dmv_Parameters_New.Ds_Report_Warehouse), "", Dmv_Parameters_New.Ds_Report_Warehouse), True) & vbCrLf
                    Sql &= ", `id_saida_almox` = " & IIf(Dmv_Parameters_New.Id_Out_Warehouse > 0, Dmv_Parameters_New.Id_Out_Warehouse, "NULL") & vbCrLf
                    Sql &= ", `ds_saida_almox` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Out_Warehouse, IIf(IsNothing(Dmv_Parameters_New.Ds_Out_Warehouse), "", Dmv_Parameters_New.Ds_Out_Warehouse), True) & vbCrLf
                    Sql &= ", `id_situacao_eq_medidor` = " & IIf(Dmv_Parameters_New.Id_Situation_Table > 0, Dmv_Parameters_New.Id_Situation_Table, "NULL") & vbCrLf
                    Sql &= ", `sg_situacao_eq_medidor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Situation_Table, IIf(IsNothing(Dmv_Parameters_New.Sg_Situation_Table), "", Dmv_Parameters_New.Sg_Situation_Table), True) & vbCrLf
                    Sql &= ", `ds_situacao_eq_medidor` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Situation_Table, IIf(IsNothing(Dmv_Parameters_New.Ds_Situation_Table), "", Dmv_Parameters_New.Ds_Situation_Table), True) & vbCrLf
                    ' As in the old row, installation and removal dates on or before 1/1/1900
                    ' leave their columns out of the statement.
                    Sql &= IIf(Dmv_Parameters_New.Dt_Install.Date > #1/1/1900#, ", `dt_instalacao` = '" & Clas_Main.Set_Date_MySql(Dmv_Parameters_New.Dt_Install, True) & "'" & vbCrLf, "")
                    Sql &= IIf(Dmv_Parameters_New.Dt_Retired.Date > #1/1/1900#, ", `dt_retirado` = '" & Clas_Main.Set_Date_MySql(Dmv_Parameters_New.Dt_Retired, True) & "'" & vbCrLf, "")
                    Sql &= ", `id_material_almox` = " & IIf(Dmv_Parameters_New.Id_Material_Warehouse > 0, Dmv_Parameters_New.Id_Material_Warehouse, "NULL") & vbCrLf
                    Sql &= ", `ds_material_almox` = " & Clas_Main.Set_String_MySql_Id(Dmv_Parameters_New.Id_Material_Warehouse, IIf(IsNothing(Dmv_Parameters_New.Ds_Material_Warehouse), "", Dmv_Parameters_New.Ds_Material_Warehouse), False) & vbCrLf
                    ' Same zlc rule as above: the three escaped parts are joined with no
                    ' separator, and a Nothing part becomes an empty string.
                    Sql &= ", `zlc` = '" & CStr(IIf(Not IsNothing(Dmv_Parameters_New.Identifier_Zone), Dmv_Parameters_New.Identifier_Zone, "")).Replace("\", "\\").Replace("'", "''") & _
                                           CStr(IIf(Not IsNothing(Dmv_Parameters_New.Identifier_Book), Dmv_Parameters_New.Identifier_Book, "")).Replace("\", "\\").Replace("'", "''") & _
                                           CStr(IIf(Not IsNothing(Dmv_Parameters_New.Identifier_Account), Dmv_Parameters_New.Identifier_Account, "")).Replace("\", "\\").Replace("'", "''") & "'" & vbCrLf
                    Sql &= ", `zona` = " & If(IsNothing(Dmv_Parameters_New.Identifier_Zone), "NULL", "'" & Dmv_Parameters_New.Identifier_Zone.Replace("\", "\\").Replace("'", "''") & "'") & vbCrLf
                    Sql &= ", `livro` = " & If(IsNothing(Dmv_Parameters_New.Identifier_Book), "NULL", "'" & Dmv_Parameters_New.Identifier_Book.Replace("\", "\\").Replace("'", "''") & "'") & vbCrLf
                    Sql &= ", `conta` = " & If(IsNothing(Dmv_Parameters_New.Identifier_Account), "NULL", "'" & Dmv_Parameters_New.Identifier_Account.Replace("\", "\\").Replace("'", "''") & "'") & vbCrLf
                    Sql &= ", `ctrl_par` = " & IIf(IIf(IsNothing(Dmv_Parameters_New.Validation), "", Dmv_Parameters_New.Validation).Trim.Length > 0, 1, 0) & vbCrLf

                    Sql &= ", `padrao` = 0" & vbCrLf
                    Sql &= ", `ativo` = 1" & vbCrLf
                    Sql &= Set_User_Table_Name("", "")

                    ' Runs only after all of the old meter's statements have run, so an error here
                    ' comes after the old row, its situation change and its report are already
                    ' executed.
                    Clas_MySQL.Adodb_Connection.Execute(Sql)

                    'Gerar Parent ID caso esteja vazio
                    If Id_Parent = 0 Then
                        Id_Parent = Get_Last_Insert_ID(Clas_Objetos.CO_Table_Eq_Medidor_Dmv, Clas_Main.Integracao.BD_Falcon)
                    End If

                    ' The new meter is always set to Id_Eq_Meterage_Situation_Installed on its
                    ' movement date, and no report is added for it. This result replaces any
                    ' earlier one, so it is what the function returns whenever this block runs.
                    Deactivates = Upd_Eq_Meterage_Situation(Dmv_Parameters_New.Id_Table, _
                                                            Id_Eq_Meterage_Situation_Installed, _
                                                            Dmv_Parameters_New.Dt_Moviment, 0, False)
                End If
            End If
            '<--

            Add_Eq_Meterage_Dmv = Deactivates

        Catch EX As Exception
            ' The handler checks the ADODB connection's Errors collection first, since a failed
            ' Execute may leave provider errors there, while other failures only carry the .NET
            ' exception.
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    ' Shows the last entry in Errors (index Count - 1), then sends ROLLBACK on the
                    ' same connection. Under MySQL rules this undoes work only if a transaction is
                    ' open on that connection.
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    'Desfazer tudo caso tenha erro. (rollback)
                    Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")
                Else
                    ' No provider error was recorded, so the exception's own message is shown and
                    ' no ROLLBACK is sent.
                    MessageBox.Show("Erro: " & EX.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
            ' Any error makes the result False, even when the old-meter step finished before it.
            Add_Eq_Meterage_Dmv = False
            Exit Function
        End Try

    End Function

#End Region

End Module
