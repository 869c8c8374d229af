' Maps form control names to quoted MySQL table names and loads one active row of such a lookup
' table into a fixed array of controls. Button and textbox handlers resolve the table from the
' sender's name through Get_Table_Name. They then call Localizar_Tabela_Padrao_1, which builds a
' SELECT filtered on `ativo` = 1 and on the navigation mode, runs it through Query_Consult and
' copies the columns into pCampos by position. By convention, index 0 of that array holds the id,
' 1 the id_aneel, 2 the descricao, and 3 and 4 any extra columns specific to the table.
Imports System.Windows.Forms
Imports Falcon_Sup
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Clas_Main

Public Class Clas_Dda
#Region "Declaração de Tabelas no padrão BD"
    ''' <summary>
    ''' Each name is already wrapped in backticks so it can be concatenated straight into SQL after
    ''' the schema name and a dot.
    ''' </summary>
    Public Shared istrTabela_Talcprd As String = "`talcprd`"
    Public Shared istrTabela_Tare As String = "`tare`"
    Public Shared istrTabela_Tcabobit As String = "`tcabobit`"
    Public Shared istrTabela_Tcabofor As String = "`tcabofor`"
    Public Shared istrTabela_Tcabogeom As String = "`tcabogeom`"
    Public Shared istrTabela_Tcaboiso As String = "`tcaboiso`"
    Public Shared istrTabela_Tcabomat As String = "`tcabomat`"
    Public Shared istrTabela_Tcapelfu As String = "`tcapelfu`"
    Public Shared istrTabela_Tcatpt As String = "`tcatpt`"
    Public Shared istrTabela_Tclasubcla As String = "`tclasubcla`"
    Public Shared istrTabela_Tclaten As String = "`tclaten`"
    Public Shared istrTabela_Tconfig As String = "`tconfig`"
    Public Shared istrTabela_Tcor As String = "`tcor`"
    Public Shared istrTabela_Tdist As String = "`tdist`"
    Public Shared istrTabela_Testalt As String = "`testalt`"
    Public Shared istrTabela_Testesf As String = "`testesf`"
    Public Shared istrTabela_Testmat As String = "`testmat`"
    Public Shared istrTabela_Testr As String = "`testr`"
    Public Shared istrTabela_Tfascon As String = "`tfascon`"
    Public Shared istrTabela_Tgrutar As String = "`tgrutar`"
    Public Shared istrTabela_Tgruten As String = "`tgruten`"
    Public Shared istrTabela_Tibge As String = "`tibge`"
    Public Shared istrTabela_Tlig As String = "`tlig`"
    Public Shared istrTabela_Tmeiiso As String = "`tmeiiso`"
    Public Shared istrTabela_Tnorope As String = "`tnorope`"
    Public Shared istrTabela_Torgener As String = "`torgener`"
    Public Shared istrTabela_Tponnot As String = "`tponnot`"
    Public Shared istrTabela_Tpos As String = "`tpos`"
    Public Shared istrTabela_Tpostotran As String = "`tpostotran`"
    Public Shared istrTabela_Tpotaprt As String = "`tpotaprt`"
    Public Shared istrTabela_Tpotrtv As String = "`tpotrtv`"
    Public Shared istrTabela_Tregu As String = "`tregu`"
    Public Shared istrTabela_Treltc As String = "`treltc`"
    Public Shared istrTabela_Treltp As String = "`treltp`"
    Public Shared istrTabela_Tsitati As String = "`tsitati`"
    Public Shared istrTabela_Tsitcont As String = "`tsitcont`"
    Public Shared istrTabela_Tsubgrp As String = "`tsubgrp`"
    Public Shared istrTabela_Tten As String = "`tten`"
    Public Shared istrTabela_Ttranf As String = "`ttranf`"
    Public Shared istrTabela_Tuni As String = "`tuni`"
#End Region

#Region "Rotinas padrões de Tabelas Tuni, Tgrutar e Tgruten"

    ''' <summary>
    ''' Strips the button name down to its table suffix, then opens the dynamic search on that table
    ''' limited to active rows, passing the resolved quoted name both as the table and as the last
    ''' argument.
    ''' </summary>
    Public Shared Sub btn_Localiza_Sub_Tabelas_Click(ByRef pForm As Form, ByRef sender As Object, Optional ByVal pstr_Criterio As String = "")
        ' Para usar esta rotina, deve selecionar no formulário todos os botões e colocar o seguinte ao Name
        ' Padrão: btn_Localiza_ + Nome da Tabela Ex.: Tuni
        ' Name: btn_Localiza_Tuni
        ' Coloque esta rotina no evento Click dos botões
        ' Use rotinas padrões do Id_Sub_Tabelas_LostFocus no evento correspondente, 

        Dim strNome_Tabela As String

        'Nome da Tabela, sem caminho
        strNome_Tabela = Get_Table_Name(sender)

        'Chamada da Pesquisa
        Clas_Pesquisa.Pesquisar_Tabela_Dinamico(pForm, "Localizar_Sub_Tabelas", Integracao.BD_Falcon, Integracao.BD_Dda_Nss, strNome_Tabela, "`ativo` = 1", "", strNome_Tabela)

    End Sub

    ''' <summary>
    ''' Removes every known control prefix from the sender's Name and matches what remains. For
    ''' example, "btn_Reg_Prox_Tuni" and "txt_IdTuni" both reduce to "Tuni" and yield "`tuni`".
    ''' </summary>
    Public Shared Function Get_Table_Name(ByRef sender As Object) As String
        Dim strTabela As String = ""

        Select Case sender.Name.Replace("txt_Id", "").Replace("btn_Reg_Prox_", "").Replace("btn_Reg_Ant_", "").Replace("btn_Reg_Pri_", "").Replace("btn_Reg_Ult_", "").Replace("btn_Localiza_", "")
            Case "Talcprd" : strTabela = istrTabela_Talcprd
            Case "Tare" : strTabela = istrTabela_Tare
            Case "Tcabobit" : strTabela = istrTabela_Tcabobit
            Case "Tcabofor" : strTabela = istrTabela_Tcabofor
            Case "Tcabogeom" : strTabela = istrTabela_Tcabogeom
            Case "Tcaboiso" : strTabela = istrTabela_Tcaboiso
            Case "Tcabomat" : strTabela = istrTabela_Tcabomat
            Case "Tcapelfu" : strTabela = istrTabela_Tcapelfu
            Case "Tcatpt" : strTabela = istrTabela_Tcatpt
            Case "Tclasubcla" : strTabela = istrTabela_Tclasubcla
            Case "Tclaten" : strTabela = istrTabela_Tclaten
            Case "Tconfig" : strTabela = istrTabela_Tconfig
            Case "Tcor" : strTabela = istrTabela_Tcor
            Case "Tdist" : strTabela = istrTabela_Tdist
            Case "Testalt" : strTabela = istrTabela_Testalt
            Case "Testesf" : strTabela = istrTabela_Testesf
            Case "Testmat" : strTabela = istrTabela_Testmat
            Case "Testr" : strTabela = istrTabela_Testr
            Case "Tfascon" : strTabela = istrTabela_Tfascon
            Case "Tgrutar" : strTabela = istrTabela_Tgrutar
            Case "Tgruten" : strTabela = istrTabela_Tgruten
            Case "Tibge" : strTabela = istrTabela_Tibge
            Case "Tlig" : strTabela = istrTabela_Tlig
            Case "Tmeiiso" : strTabela = istrTabela_Tmeiiso
            Case "Tnorope" : strTabela = istrTabela_Tnorope
            Case "Torgener" : strTabela = istrTabela_Torgener
            Case "Tponnot" : strTabela = istrTabela_Tponnot
            Case "Tpos" : strTabela = istrTabela_Tpos
            Case "Tpostotran" : strTabela = istrTabela_Tpostotran
            Case "Tpotaprt" : strTabela = istrTabela_Tpotaprt
            Case "Tpotrtv" : strTabela = istrTabela_Tpotrtv
            Case "Tregu" : strTabela = istrTabela_Tregu
            Case "Treltc" : strTabela = istrTabela_Treltc
            Case "Treltp" : strTabela = istrTabela_Treltp
            Case "Tsitati" : strTabela = istrTabela_Tsitati
            Case "Tsitcont" : strTabela = istrTabela_Tsitcont
            Case "Tsubgrp" : strTabela = istrTabela_Tsubgrp
            Case "Tten" : strTabela = istrTabela_Tten
            Case "Ttranf" : strTabela = istrTabela_Ttranf
            Case "Tuni" : strTabela = istrTabela_Tuni
        End Select

        ' A suffix that matches no case returns an empty string, so the caller builds a query with
        ' no table name.
        Return strTabela

    End Function

    ''' <summary>
    ''' Chooses the navigation mode from the button name and reads the current id from pCampos(0).
    ''' </summary>
    Public Shared Sub btn_Reg_Navega_Sub_Tabelas_Click(ByRef sender As Object, ByRef pCampos() As Control, Optional ByVal pstr_Criterio As String = "")
        If sender.Name.Contains("btn_Reg_Prox_") Then
            ' A non-numeric id becomes 0 here, so "`id` > 0" returns the lowest active id. For
            ' Previous the fallback is 1, giving "`id` < 1".
            Localizar_Tabela_Padrao_1(IIf(IsNumeric(pCampos(0).Text), pCampos(0).Text, 0), Get_Table_Name(sender), pCampos, "Next", Integracao.BD_Dda_Nss, pstr_Criterio)
        ElseIf sender.Name.Contains("btn_Reg_Ant_") Then
            Localizar_Tabela_Padrao_1(IIf(IsNumeric(pCampos(0).Text), pCampos(0).Text, 1), Get_Table_Name(sender), pCampos, "Previous", Integracao.BD_Dda_Nss, pstr_Criterio)
        ElseIf sender.Name.Contains("btn_Reg_Pri_") Then
            ' First and Last pass 0 because no id condition is added for those modes.
            Localizar_Tabela_Padrao_1(0, Get_Table_Name(sender), pCampos, "First", Integracao.BD_Dda_Nss, pstr_Criterio)
        ElseIf sender.Name.Contains("btn_Reg_Ult_") Then
            Localizar_Tabela_Padrao_1(0, Get_Table_Name(sender), pCampos, "Last", Integracao.BD_Dda_Nss, pstr_Criterio)
        End If
    End Sub


    ''' <summary>
    ''' Builds and runs the query for one row, then fills the controls. pstr_Navega is one of
    ''' "Geral" (exact id), "Next", "Previous", "First" or "Last".
    ''' </summary>
    Public Shared Sub Localizar_Tabela_Padrao_1(ByVal pId As Double, ByVal pTabela As String, ByRef pCampos() As Control, Optional ByVal pstr_Navega As String = "Geral", Optional ByVal pDataBase As String = "", Optional ByVal pCriterio As String = "")
        ' Esta rotina deve estar obrigatóriamente no arquivo Clas_Dda.vb
        ' Para todos os nomes de Tabelas comece sempre com T. Exemplo de Tabela Estado UF: tuf

        Dim istr_Valor As Boolean = False
        Dim istrsig_r_sari As Boolean = False
        Dim istr_Fases As Boolean = False
        Dim istr_Dois_Fios_Fases As Boolean = False
        Dim istr_Ano_Mes As Boolean = False
        Dim istrSQL As String = ""
        Dim rs_Consult As New ADODB.Recordset
        Try
            ' An empty database name falls back to the default schema MySql_Schema_Name.
            If pDataBase.Trim = "" Then pDataBase = MySql_Schema_Name
            istr_Valor = Valid_Exist_Column_Name(pDataBase, pTabela, "valor")
            ' The test is a substring match on the quoted name, so "`tdist`" and any other name
            ' containing "tdist" set these flags.
            If pTabela.Contains("tdist") Then
                istrsig_r_sari = True 'pois são dois parâmetros
                istr_Fases = True
            ElseIf pTabela.Contains("tfascon") Then
                istr_Dois_Fios_Fases = True
                istr_Ano_Mes = True
            End If

            istrSQL = "SELECT * FROM " & pDataBase & "." & pTabela
            ' pCriterio is appended directly after "`ativo` = 1" with no separator, so callers
            ' must start it with their own " AND ".
            istrSQL &= " WHERE `ativo` = 1" & pCriterio

            ' For Next with pId 5 the final SQL ends "WHERE `ativo` = 1 AND `id` > 5 ORDER BY `id`
            ' ASC LIMIT 0, 1". For Geral it ends "AND `id` = 5" with no ordering or limit.
            If pstr_Navega = "Previous" Or pstr_Navega = "Geral" Or pstr_Navega = "Next" Then
                'tôdas as tarefas em duas condições
                istrSQL &= " AND `id` " & IIf(pstr_Navega = "Previous", " < ", IIf(pstr_Navega = "Next", " > ", " = ")) & pId
            End If
            ' Descending order with a limit of one picks the nearest lower id for Previous and the
            ' highest id for Last.
            If pstr_Navega = "Previous" Or pstr_Navega = "Last" Then
                istrSQL &= " ORDER BY `id` DESC LIMIT 0, 1"
            End If
            If pstr_Navega = "Next" Or pstr_Navega = "First" Then
                istrSQL &= " ORDER BY `id` ASC LIMIT 0, 1"
            End If

            ' If Query_Consult reports failure, the controls are left untouched and no message is
            ' shown here.
            If Query_Consult(istrSQL, rs_Consult, True, True) Then
                With rs_Consult
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            'sequência padrão dos controles:
                            pCampos(0).Text = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                            pCampos(1).Text = IIf(IsDBNull(.Fields("id_aneel").Value), "", .Fields("id_aneel").Value)
                            pCampos(2).Text = IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value)

                            ' A `valor` column takes precedence over every table-specific branch
                            ' below, even for tdist and tfascon.
                            If istr_Valor Then
                                pCampos(3).Text = IIf(IsDBNull(.Fields("valor").Value), 0, .Fields("valor").Value)

                            ElseIf istr_Dois_Fios_Fases And istr_Ano_Mes Then
                                ' tfascon sets both of its flags, so it lands here and fills two
                                ' extra controls with whole-number formats of quant_fios and
                                ' fases.
                                pCampos(3).Text = Format(IIf(IsDBNull(.Fields("quant_fios").Value), 0, .Fields("quant_fios").Value), "#0")
                                pCampos(4).Text = Format(IIf(IsDBNull(.Fields("fases").Value), 0, .Fields("fases").Value), "#0")

                            ElseIf istr_Dois_Fios_Fases Then
                                pCampos(3).Text = Format(IIf(IsDBNull(.Fields("quant_fios").Value), 0, .Fields("quant_fios").Value), "#0")

                            ElseIf istr_Ano_Mes Then
                                pCampos(3).Text = Format(IIf(IsDBNull(.Fields("fases").Value), 0, .Fields("fases").Value), "#0")

                            ElseIf istrsig_r_sari And istr_Fases Then
                                ' tdist sets both of its flags, so it fills controls 3 and 4 with
                                ' sig_r and sari.
                                pCampos(3).Text = Format(IIf(IsDBNull(.Fields("sig_r").Value), 0, .Fields("sig_r").Value), "#0")
                                pCampos(4).Text = Format(IIf(IsDBNull(.Fields("sari").Value), 0, .Fields("sari").Value), "#0")

                            ElseIf istrsig_r_sari Then
                                pCampos(3).Text = Format(IIf(IsDBNull(.Fields("sig_r").Value), 0, .Fields("sig_r").Value), "#0")

                            ElseIf istr_Fases Then
                                pCampos(3).Text = Format(IIf(IsDBNull(.Fields("fases").Value), 0, .Fields("fases").Value), "#0")

                            End If


                        Else
                            ' Only an exact-id lookup warns when no row is found. With the other
                            ' navigation modes an empty result leaves the current record on
                            ' screen, for example when Next is pressed on the last id.
                            If pstr_Navega = "Geral" Then
                                MessageBox.Show("Registro inválido, tente outro!", Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                ' The fields are cleared and focus returns to the id only when the
                                ' id control is enabled.
                                If pCampos(0).Enabled Then
                                    pCampos(0).Text = "0"
                                    ' pCampos(1) must be a TextBox, or the cast throws and the
                                    ' error message below is shown instead.
                                    DirectCast(pCampos(1), TextBox).Clear()
                                    pCampos(2).Text = ""
                                    pCampos(0).Focus()
                                End If
                            End If
                        End If
                        ' The recordset is closed only when it was opened.
                        .Close()
                    End If
                End With
            End If
        Catch ex As Exception
            MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every path, including after an error is shown.
            rs_Consult = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the typed id when the id textbox loses focus, using the exact-id mode.
    ''' </summary>
    Public Shared Sub Id_Sub_Tabelas_LostFocus(ByVal sender As Object, ByVal pId As Double, ByRef pCampos() As Control, Optional ByVal pstr_Criterio As String = "")
        ' A non-numeric entry counts as 0, so it never triggers a lookup.
        If IIf(IsNumeric(sender.Text), sender.Text, 0) > 0 Then
            ' Skips the query when the typed id equals pId, so the same record is not loaded
            ' again.
            If pId <> sender.text Then
                Localizar_Tabela_Padrao_1(sender.Text, Get_Table_Name(sender), pCampos, , Integracao.BD_Dda_Nss, pstr_Criterio)
            End If
        ElseIf sender.Text.ToString.Trim.Length = 0 Then
            ' A blank box is reset to "0". Non-numeric text that is not blank is left as typed.
            sender.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as Localizar_Tabela_Padrao_1, but always against Integracao.BD_Dda_Nss.
    ''' </summary>
    Public Shared Sub Localizar_Tabelas(ByVal pId As Double, ByVal pTabela As String, ByRef pCampos() As Control, Optional ByVal pstr_Navega As String = "Geral", Optional ByVal pstr_Criterio As String = "")
        Localizar_Tabela_Padrao_1(pId, pTabela, pCampos, pstr_Navega, Integracao.BD_Dda_Nss, pstr_Criterio)
    End Sub

#End Region

End Class
