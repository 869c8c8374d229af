' Loads and steps through rows of small lookup tables into groups of three text boxes on Windows
' Forms screens, and opens a search over those tables. The Name of the button or text box that
' raised an event is stripped of its known prefix, and Get_Table_Name maps what is left to one of
' the backtick-quoted table names held in the shared fields. The click and lost-focus handlers
' then pass that table to Localizar_Tabela_Padrao_1, which builds a SELECT limited to `ativo` = 1
' and copies `id`, `id_aneel` and `descricao` into pCampos(0), pCampos(1) and pCampos(2). Every
' caller must supply that array as TextBoxes in that order, because the fields are written by
' position.
Imports System.Windows.Forms
Imports Falcon_Sup

''' <summary>
''' Holds only Shared members, so it keeps no per-form state; the only shared data is the set of
''' table-name fields, which every form reads.
''' </summary>
Public Class Clas_Mcpse
    ''' <summary>
    ''' Each table name already carries MySQL backticks so it can be appended straight after
    ''' "schema." in the FROM clause. The fields are Public and not ReadOnly, so an assignment
    ''' anywhere changes the table that every later lookup uses.
    ''' </summary>
    Public Shared istrTabela_Altura As String = "`altura`"
    Public Shared istrTabela_Altura_145 As String = "`altura_145`"
    Public Shared istrTabela_Altura_150 As String = "`altura_150`"
    Public Shared istrTabela_Altura_155 As String = "`altura_155`"
    Public Shared istrTabela_Altura_170 As String = "`altura_170`"
    Public Shared istrTabela_Altura_350_02 As String = "`altura_350_02`"
    Public Shared istrTabela_Altura_350_25 As String = "`altura_350_25`"
    Public Shared istrTabela_Area_350_01 As String = "`area_350_01`"
    Public Shared istrTabela_Bitola_180 As String = "`bitola_180`"
    Public Shared istrTabela_Bitola_A As String = "`bitola_a`"
    Public Shared istrTabela_Bitola_B As String = "`bitola_b`"
    Public Shared istrTabela_Capacidade_140 As String = "`capacidade_140`"
    Public Shared istrTabela_Capacidade_280 As String = "`capacidade_280`"
    Public Shared istrTabela_Capacidade_315 As String = "`capacidade_315`"
    Public Shared istrTabela_Capacidade_350_20 As String = "`capacidade_350_20`"
    Public Shared istrTabela_Capacidade_Interrupcao As String = "`capacidade_interrupcao`"
    Public Shared istrTabela_Carregamento_Esforco As String = "`carregamento_esforco`"
    Public Shared istrTabela_Classe_Exatidao As String = "`classe_exatidao`"
    Public Shared istrTabela_Classe_Tensao As String = "`classe_tensao`"
    Public Shared istrTabela_Cm As String = "`cm`"
    Public Shared istrTabela_Cm_D1 As String = "`cm_d1`"
    Public Shared istrTabela_Cm_D2 As String = "`cm_d2`"
    Public Shared istrTabela_Cm_D3 As String = "`cm_d3`"
    Public Shared istrTabela_Combustivel_585 As String = "`combustivel_585`"
    Public Shared istrTabela_Combustivel_600 As String = "`combustivel_600`"
    Public Shared istrTabela_Composicao_190_03 As String = "`composicao_190_03`"
    Public Shared istrTabela_Comprimento_145 As String = "`comprimento_145`"
    Public Shared istrTabela_Comprimento_150 As String = "`comprimento_150`"
    Public Shared istrTabela_Comprimento_180 As String = "`comprimento_180`"
    Public Shared istrTabela_Comprimento_185 As String = "`comprimento_185`"
    Public Shared istrTabela_Comprimento_350_02 As String = "`comprimento_350_02`"
    Public Shared istrTabela_Comprimento_350_20 As String = "`comprimento_350_20`"
    Public Shared istrTabela_Comprimento_350_25 As String = "`comprimento_350_25`"
    Public Shared istrTabela_Comprimento_350_30 As String = "`comprimento_350_30`"
    Public Shared istrTabela_Comprimento_350_38 As String = "`comprimento_350_38`"
    Public Shared istrTabela_Comprimento_350_40 As String = "`comprimento_350_40`"
    Public Shared istrTabela_Comprimento_350_50 As String = "`comprimento_350_50`"
    Public Shared istrTabela_Comutacao_570 As String = "`comutacao_570`"
    Public Shared istrTabela_Corrente_Nominal As String = "`corrente_nominal`"
    Public Shared istrTabela_Cota_Crista_350_02 As String = "`cota_crista_350_02`"
    Public Shared istrTabela_Cota_Soleira_350_20 As String = "`cota_soleira_350_20`"
    Public Shared istrTabela_Diametro_155 As String = "`diametro_155`"
    Public Shared istrTabela_Diametro_185 As String = "`diametro_185`"
    Public Shared istrTabela_Elemento_Resistivo_310 As String = "`elemento_resistivo_310`"
    Public Shared istrTabela_Fases_Polos As String = "`fases_polos`"
    Public Shared istrTabela_Fator_Potencia_275 As String = "`fator_potencia_275`"
    Public Shared istrTabela_Fator_Potencia_590_05 As String = "`fator_potencia_590_05`"
    Public Shared istrTabela_Funcao_305 As String = "`funcao_305`"
    Public Shared istrTabela_Grandeza_Medida_295 As String = "`grandeza_medida_295`"
    Public Shared istrTabela_Isolamento_135 As String = "`isolamento_135`"
    Public Shared istrTabela_Isolamento_190 As String = "`isolamento_190`"
    Public Shared istrTabela_Largura_145 As String = "`largura_145`"
    Public Shared istrTabela_Largura_150 As String = "`largura_150`"
    Public Shared istrTabela_Largura_170 As String = "`largura_170`"
    Public Shared istrTabela_Largura_350_02 As String = "`largura_350_02`"
    Public Shared istrTabela_Largura_350_20 As String = "`largura_350_20`"
    Public Shared istrTabela_Largura_350_30 As String = "`largura_350_30`"
    Public Shared istrTabela_Largura_350_38 As String = "`largura_350_38`"
    Public Shared istrTabela_Largura_350_40 As String = "`largura_350_40`"
    Public Shared istrTabela_Largura_350_50 As String = "`largura_350_50`"
    Public Shared istrTabela_Local_Instalacao_210 As String = "`local_instalacao_210`"
    Public Shared istrTabela_Local_Instalacao_575 As String = "`local_instalacao_575`"
    Public Shared istrTabela_Material_135 As String = "`material_135`"
    Public Shared istrTabela_Material_135_03 As String = "`material_135_03`"
    Public Shared istrTabela_Material_180 As String = "`material_180`"
    Public Shared istrTabela_Material_190 As String = "`material_190`"
    Public Shared istrTabela_Material_190_03 As String = "`material_190_03`"
    Public Shared istrTabela_Material_255_01 As String = "`material_255_01`"
    Public Shared istrTabela_Material_255_02 As String = "`material_255_02`"
    Public Shared istrTabela_Material_265 As String = "`material_265`"
    Public Shared istrTabela_Material_310 As String = "`material_310`"
    Public Shared istrTabela_Material_590_15 As String = "`material_590_15`"
    Public Shared istrTabela_Modulo_Corte_295 As String = "`modulo_corte_295`"
    Public Shared istrTabela_Modulo_Display_295 As String = "`modulo_display_295`"
    Public Shared istrTabela_Nivel_Jusante_350_01 As String = "`nivel_jusante_350_01`"
    Public Shared istrTabela_Nivel_Montante_350_01 As String = "`nivel_montante_350_01`"
    Public Shared istrTabela_Potencia_585 As String = "`potencia_585`"
    Public Shared istrTabela_Potencia_590_05 As String = "`potencia_590_05`"
    Public Shared istrTabela_Potencia_595 As String = "`potencia_595`"
    Public Shared istrTabela_Potencia_600 As String = "`potencia_600`"
    Public Shared istrTabela_Potencia_605_01 As String = "`potencia_605_01`"
    Public Shared istrTabela_Potencia_605_10 As String = "`potencia_605_10`"
    Public Shared istrTabela_Potencia_605_15 As String = "`potencia_605_15`"
    Public Shared istrTabela_Potencia_A As String = "`potencia_a`"
    Public Shared istrTabela_Potencia_B As String = "`potencia_b`"
    Public Shared istrTabela_Pressao_140 As String = "`pressao_140`"
    Public Shared istrTabela_Pressao_280 As String = "`pressao_280`"
    Public Shared istrTabela_Queda_595 As String = "`queda_595`"
    Public Shared istrTabela_Relacao_Conversao_195 As String = "`relacao_conversao_195`"
    Public Shared istrTabela_Relacao_Conversao_200 As String = "`relacao_conversao_200`"
    Public Shared istrTabela_Relacao_Corrente As String = "`relacao_corrente`"
    Public Shared istrTabela_Relacao_Tensao As String = "`relacao_tensao`"
    Public Shared istrTabela_Relacao_Transformacao As String = "`relacao_transformacao`"
    Public Shared istrTabela_Rendimento_Maximo_275 As String = "`rendimento_maximo_275`"
    Public Shared istrTabela_Rendimento_Maximo_595 As String = "`rendimento_maximo_595`"
    Public Shared istrTabela_Rotacao_275 As String = "`rotacao_275`"
    Public Shared istrTabela_Rotacao_585 As String = "`rotacao_585`"
    Public Shared istrTabela_Rotacao_590_05 As String = "`rotacao_590_05`"
    Public Shared istrTabela_Rotacao_595 As String = "`rotacao_595`"
    Public Shared istrTabela_Rotacao_600 As String = "`rotacao_600`"
    Public Shared istrTabela_Secao_180 As String = "`secao_180`"
    Public Shared istrTabela_Temperatura_140 As String = "`temperatura_140`"
    Public Shared istrTabela_Temperatura_280 As String = "`temperatura_280`"
    Public Shared istrTabela_Ti As String = "`ti`"
    Public Shared istrTabela_Tipo_170 As String = "`tipo_170`"
    Public Shared istrTabela_Tipo_185 As String = "`tipo_185`"
    Public Shared istrTabela_Tipo_190_03 As String = "`tipo_190_03`"
    Public Shared istrTabela_Tipo_255_01 As String = "`tipo_255_01`"
    Public Shared istrTabela_Tipo_255_02 As String = "`tipo_255_02`"
    Public Shared istrTabela_Tipo_350_02 As String = "`tipo_350_02`"
    Public Shared istrTabela_Tipo_350_20 As String = "`tipo_350_20`"
    Public Shared istrTabela_Tipo_350_25 As String = "`tipo_350_25`"
    Public Shared istrTabela_Tipo_350_30 As String = "`tipo_350_30`"
    Public Shared istrTabela_Tipo_350_38 As String = "`tipo_350_38`"
    Public Shared istrTabela_Tipo_350_40 As String = "`tipo_350_40`"
    Public Shared istrTabela_Tipo_350_50 As String = "`tipo_350_50`"
    Public Shared istrTabela_Tipo_375 As String = "`tipo_375`"
    Public Shared istrTabela_Tipo_480 As String = "`tipo_480`"
    Public Shared istrTabela_Tipo_590_05 As String = "`tipo_590_05`"
    Public Shared istrTabela_Tipo_Bem As String = "`tipo_bem`"
    Public Shared istrTabela_Tipo_Comunicacao_295 As String = "`tipo_comunicacao_295`"
    Public Shared istrTabela_Tipo_Comunicacao_485 As String = "`tipo_comunicacao_485`"
    Public Shared istrTabela_Tipo_Controle As String = "`tipo_controle`"
    Public Shared istrTabela_Tipo_Isolamento As String = "`tipo_isolamento`"
    Public Shared istrTabela_Tipo_Protecao_565 As String = "`tipo_protecao_565`"
    Public Shared istrTabela_Tuc As String = "`tuc`"
    Public Shared istrTabela_Vazao_Agua_175 As String = "`vazao_agua_175`"
    Public Shared istrTabela_Vazao_Vapor_175 As String = "`vazao_vapor_175`"
    ''' <summary>
    ''' The part of each field name after istrTabela_ equals a Case label in Get_Table_Name. Adding
    ''' a sub-table therefore needs both a field here and a matching Case, and controls must be
    ''' named with that same suffix.
    ''' </summary>
    Public Shared istrTabela_Volume_350_01 As String = "`volume_350_01`"
    ''' <summary>
    ''' Opens the dynamic search for the table that the clicked button stands for, giving it the two
    ''' configured database names and the filter `ativo` = 1. If the button name matches no Case, an
    ''' empty table name is passed on.
    ''' </summary>
    Public Shared Sub btn_Localiza_Sub_Tabelas_Click(ByRef pForm As Form, ByRef sender As Object, Optional ByVal pstr_Criterio As String = "")
        ' A button named btn_Localiza_Material_180 becomes "Material_180" after stripping, which
        ' resolves to `material_180`.
        Dim str_Tabela As String = Get_Table_Name(sender)

        Clas_Pesquisa.Pesquisar_Tabela_Dinamico(pForm, "Localizar_Sub_Tabelas", Clas_Main.Integracao.BD_Falcon, Clas_Main.Integracao.BD_Mcpse_Nss, str_Tabela, "`ativo` = 1", "", str_Tabela)
    End Sub
    ''' <summary>
    ''' sender is late bound: any object with a Name property works, and an object without one
    ''' raises a run-time error here. An unmatched name falls through every Case and leaves the
    ''' result empty.
    ''' </summary>
    Public Shared Function Get_Table_Name(ByRef sender As Object) As String
        Dim str_Tabela As String = ""

        ' Each Replace removes the text wherever it occurs, not only at the start. There is no
        ' underscore after txt_Id, so a text box named txt_IdTipo_350_20 reduces to "Tipo_350_20",
        ' and btn_Reg_Prox_Potencia_A reduces to "Potencia_A". The reduced string must equal a
        ' label exactly to be matched.
        Select Case sender.Name.Replace("txt_Id", "").Replace("btn_Reg_Prox_", "").Replace("btn_Reg_Ant_", "").Replace("btn_Reg_Pri_", "").Replace("btn_Reg_Ult_", "").Replace("btn_Localiza_", "")
            ' The labels below are compared with the reduced control name. The first label that
            ' matches supplies the field, and that field supplies the quoted table name.
            Case "Altura" : str_Tabela = istrTabela_Altura
            Case "Altura_145" : str_Tabela = istrTabela_Altura_145
            Case "Altura_150" : str_Tabela = istrTabela_Altura_150
            Case "Altura_155" : str_Tabela = istrTabela_Altura_155
            Case "Altura_170" : str_Tabela = istrTabela_Altura_170
            Case "Altura_350_02" : str_Tabela = istrTabela_Altura_350_02
            Case "Altura_350_25" : str_Tabela = istrTabela_Altura_350_25
            Case "Area_350_01" : str_Tabela = istrTabela_Area_350_01
            Case "Bitola_180" : str_Tabela = istrTabela_Bitola_180
            Case "Bitola_A" : str_Tabela = istrTabela_Bitola_A
            Case "Bitola_B" : str_Tabela = istrTabela_Bitola_B
            Case "Capacidade_140" : str_Tabela = istrTabela_Capacidade_140
            Case "Capacidade_280" : str_Tabela = istrTabela_Capacidade_280
            Case "Capacidade_315" : str_Tabela = istrTabela_Capacidade_315
            Case "Capacidade_350_20" : str_Tabela = istrTabela_Capacidade_350_20
            Case "Capacidade_Interrupcao" : str_Tabela = istrTabela_Capacidade_Interrupcao
            Case "Carregamento_Esforco" : str_Tabela = istrTabela_Carregamento_Esforco

            Case "Classe_Exatidao" : str_Tabela = istrTabela_Classe_Exatidao
            Case "Classe_Tensao" : str_Tabela = istrTabela_Classe_Tensao
            Case "Cm" : str_Tabela = istrTabela_Cm
            Case "Cm_D1" : str_Tabela = istrTabela_Cm_D1
            Case "Cm_D2" : str_Tabela = istrTabela_Cm_D2
            Case "Cm_D3" : str_Tabela = istrTabela_Cm_D3
            Case "Combustivel_585" : str_Tabela = istrTabela_Combustivel_585
            Case "Combustivel_600" : str_Tabela = istrTabela_Combustivel_600
            Case "Composicao_190_03" : str_Tabela = istrTabela_Composicao_190_03
            Case "Comprimento_145" : str_Tabela = istrTabela_Comprimento_145
            Case "Comprimento_150" : str_Tabela = istrTabela_Comprimento_150
            Case "Comprimento_180" : str_Tabela = istrTabela_Comprimento_180
            Case "Comprimento_185" : str_Tabela = istrTabela_Comprimento_185
            Case "Comprimento_350_02" : str_Tabela = istrTabela_Comprimento_350_02
            Case "Comprimento_350_20" : str_Tabela = istrTabela_Comprimento_350_20
            Case "Comprimento_350_25" : str_Tabela = istrTabela_Comprimento_350_25
            Case "Comprimento_350_30" : str_Tabela = istrTabela_Comprimento_350_30
            Case "Comprimento_350_38" : str_Tabela = istrTabela_Comprimento_350_38
            Case "Comprimento_350_40" : str_Tabela = istrTabela_Comprimento_350_40
            Case "Comprimento_350_50" : str_Tabela = istrTabela_Comprimento_350_50
            Case "Comutacao_570" : str_Tabela = istrTabela_Comutacao_570
            Case "Corrente_Nominal" : str_Tabela = istrTabela_Corrente_Nominal
            Case "Cota_Crista_350_02" : str_Tabela = istrTabela_Cota_Crista_350_02
            Case "Cota_Soleira_350_20" : str_Tabela = istrTabela_Cota_Soleira_350_20
            Case "Diametro_155" : str_Tabela = istrTabela_Diametro_155
            Case "Diametro_185" : str_Tabela = istrTabela_Diametro_185

            Case "Elemento_Resistivo_310" : str_Tabela = istrTabela_Elemento_Resistivo_310
            Case "Fases_Polos" : str_Tabela = istrTabela_Fases_Polos
            Case "Fator_Potencia_275" : str_Tabela = istrTabela_Fator_Potencia_275
            Case "Fator_Potencia_590_05" : str_Tabela = istrTabela_Fator_Potencia_590_05
            Case "Funcao_305" : str_Tabela = istrTabela_Funcao_305
            Case "Grandeza_Medida_295" : str_Tabela = istrTabela_Grandeza_Medida_295

            Case "Isolamento_135" : str_Tabela = istrTabela_Isolamento_135
            Case "Isolamento_190" : str_Tabela = istrTabela_Isolamento_190
            Case "Largura_145" : str_Tabela = istrTabela_Largura_145

            Case "Largura_150" : str_Tabela = istrTabela_Largura_150
            Case "Largura_170" : str_Tabela = istrTabela_Largura_170
            Case "Largura_350_02" : str_Tabela = istrTabela_Largura_350_02
            Case "Largura_350_20" : str_Tabela = istrTabela_Largura_350_20
            Case "Largura_350_30" : str_Tabela = istrTabela_Largura_350_30
            Case "Largura_350_38" : str_Tabela = istrTabela_Largura_350_38
            Case "Largura_350_40" : str_Tabela = istrTabela_Largura_350_40
            Case "Largura_350_50" : str_Tabela = istrTabela_Largura_350_50
            Case "Local_Instalacao_210" : str_Tabela = istrTabela_Local_Instalacao_210
            Case "Local_Instalacao_575" : str_Tabela = istrTabela_Local_Instalacao_575

            Case "Material_135" : str_Tabela = istrTabela_Material_135
            Case "Material_135_03" : str_Tabela = istrTabela_Material_135_03
            Case "Material_180" : str_Tabela = istrTabela_Material_180
            Case "Material_190" : str_Tabela = istrTabela_Material_190
            Case "Material_190_03" : str_Tabela = istrTabela_Material_190_03
            Case "Material_255_01" : str_Tabela = istrTabela_Material_255_01
            Case "Material_255_02" : str_Tabela = istrTabela_Material_255_02
            Case "Material_265" : str_Tabela = istrTabela_Material_265
            Case "Material_310" : str_Tabela = istrTabela_Material_310
            Case "Material_590_15" : str_Tabela = istrTabela_Material_590_15

            Case "Modulo_Corte_295" : str_Tabela = istrTabela_Modulo_Corte_295
            Case "Modulo_Display_295" : str_Tabela = istrTabela_Modulo_Display_295
            Case "Nivel_Jusante_350_01" : str_Tabela = istrTabela_Nivel_Jusante_350_01
            Case "Nivel_Montante_350_01" : str_Tabela = istrTabela_Nivel_Montante_350_01
            Case "Potencia_585" : str_Tabela = istrTabela_Potencia_585

            Case "Potencia_590_05" : str_Tabela = istrTabela_Potencia_590_05
            Case "Potencia_595" : str_Tabela = istrTabela_Potencia_595

            Case "Potencia_600" : str_Tabela = istrTabela_Potencia_600
            Case "Potencia_605_01" : str_Tabela = istrTabela_Potencia_605_01
            Case "Potencia_605_10" : str_Tabela = istrTabela_Potencia_605_10
            Case "Potencia_605_15" : str_Tabela = istrTabela_Potencia_605_15
            Case "Potencia_A" : str_Tabela = istrTabela_Potencia_A

            Case "Potencia_B" : str_Tabela = istrTabela_Potencia_B

            Case "Pressao_140" : str_Tabela = istrTabela_Pressao_140
            Case "Pressao_280" : str_Tabela = istrTabela_Pressao_280
            Case "Queda_595" : str_Tabela = istrTabela_Queda_595
            Case "Relacao_Conversao_195" : str_Tabela = istrTabela_Relacao_Conversao_195
            Case "Relacao_Conversao_200" : str_Tabela = istrTabela_Relacao_Conversao_200
            Case "Relacao_Corrente" : str_Tabela = istrTabela_Relacao_Corrente

            Case "Relacao_Tensao" : str_Tabela = istrTabela_Relacao_Tensao
            Case "Relacao_Transformacao" : str_Tabela = istrTabela_Relacao_Transformacao
            Case "Rendimento_Maximo_275" : str_Tabela = istrTabela_Rendimento_Maximo_275
            Case "Rendimento_Maximo_595" : str_Tabela = istrTabela_Rendimento_Maximo_595

            Case "Rotacao_275" : str_Tabela = istrTabela_Rotacao_275
            Case "Rotacao_585" : str_Tabela = istrTabela_Rotacao_585
            Case "Rotacao_590_05" : str_Tabela = istrTabela_Rotacao_590_05
            Case "Rotacao_595" : str_Tabela = istrTabela_Rotacao_595
            Case "Rotacao_600" : str_Tabela = istrTabela_Rotacao_600
            Case "Secao_180" : str_Tabela = istrTabela_Secao_180
            Case "Temperatura_140" : str_Tabela = istrTabela_Temperatura_140
            Case "Temperatura_280" : str_Tabela = istrTabela_Temperatura_280
            Case "Ti" : str_Tabela = istrTabela_Ti
            Case "Tipo_170" : str_Tabela = istrTabela_Tipo_170

            Case "Tipo_185" : str_Tabela = istrTabela_Tipo_185

            Case "Tipo_190_03" : str_Tabela = istrTabela_Tipo_190_03
            Case "Tipo_255_01" : str_Tabela = istrTabela_Tipo_255_01
            Case "Tipo_255_02" : str_Tabela = istrTabela_Tipo_255_02

            Case "Tipo_350_02" : str_Tabela = istrTabela_Tipo_350_02

            Case "Tipo_350_20" : str_Tabela = istrTabela_Tipo_350_20
            Case "Tipo_350_25" : str_Tabela = istrTabela_Tipo_350_25
            Case "Tipo_350_30" : str_Tabela = istrTabela_Tipo_350_30
            Case "Tipo_350_38" : str_Tabela = istrTabela_Tipo_350_38
            Case "Tipo_350_40" : str_Tabela = istrTabela_Tipo_350_40
            Case "Tipo_350_50" : str_Tabela = istrTabela_Tipo_350_50

            Case "Tipo_375" : str_Tabela = istrTabela_Tipo_375
            Case "Tipo_480" : str_Tabela = istrTabela_Tipo_480

            Case "Tipo_590_05" : str_Tabela = istrTabela_Tipo_590_05
            Case "Tipo_Bem" : str_Tabela = istrTabela_Tipo_Bem
            Case "Tipo_Comunicacao_295" : str_Tabela = istrTabela_Tipo_Comunicacao_295
            Case "Tipo_Comunicacao_485" : str_Tabela = istrTabela_Tipo_Comunicacao_485
            Case "Tipo_Controle" : str_Tabela = istrTabela_Tipo_Controle
            Case "Tipo_Isolamento" : str_Tabela = istrTabela_Tipo_Isolamento

            Case "Tipo_Protecao_565" : str_Tabela = istrTabela_Tipo_Protecao_565
            Case "Tuc" : str_Tabela = istrTabela_Tuc
            Case "Vazao_Agua_175" : str_Tabela = istrTabela_Vazao_Agua_175
            Case "Vazao_Vapor_175" : str_Tabela = istrTabela_Vazao_Vapor_175
            Case "Volume_350_01" : str_Tabela = istrTabela_Volume_350_01
        End Select

        ' An empty string comes back for an unknown control. Callers do not check it, so the SQL
        ' they build would have nothing after "schema.".
        Return str_Tabela
    End Function
    ''' <summary>
    ''' The sender name is tested in the order Prox, Ant, Pri, Ult, and the first substring found
    ''' fixes the direction. A name containing none of them does nothing. Every branch queries
    ''' BD_Mcpse_Nss and forwards pstr_Criterio unchanged.
    ''' </summary>
    Public Shared Sub btn_Reg_Navega_Sub_Tabelas_Click(ByRef sender As Object, ByRef pCampos() As System.Windows.Forms.Control, Optional ByVal pstr_Criterio As String = "")
        If sender.Name.Contains("btn_Reg_Prox_") Then
            ' The current id in pCampos(0) is the starting point, or 0 when the text is not
            ' numeric. For example, "15" produces WHERE `ativo` = 1 AND `id` > 15 ORDER BY `id`
            ' ASC LIMIT 0, 1, which is the next active row. An empty box gives id > 0, which is
            ' the lowest active id.
            Localizar_Tabela_Padrao_1(Convert.ToDouble(IIf(IsNumeric(CType(pCampos(0), TextBox).Text), CType(pCampos(0), TextBox).Text, 0)), Get_Table_Name(sender), pCampos, "Next", Clas_Main.Integracao.BD_Mcpse_Nss, pstr_Criterio)
        ElseIf sender.Name.Contains("btn_Reg_Ant_") Then
            ' When the text is not numeric the start is 1 instead of 0. The query becomes id < 1
            ' in descending order, so it only finds a row whose id is below 1.
            Localizar_Tabela_Padrao_1(Convert.ToDouble(IIf(IsNumeric(CType(pCampos(0), TextBox).Text), CType(pCampos(0), TextBox).Text, 1)), Get_Table_Name(sender), pCampos, "Previous", Clas_Main.Integracao.BD_Mcpse_Nss, pstr_Criterio)
        ElseIf sender.Name.Contains("btn_Reg_Pri_") Then
            ' The id argument is irrelevant for First and Last, because only Geral, Next and
            ' Previous add an id condition. This branch simply takes the lowest active id.
            Localizar_Tabela_Padrao_1(0, Get_Table_Name(sender), pCampos, "First", Clas_Main.Integracao.BD_Mcpse_Nss, pstr_Criterio)
        ElseIf sender.Name.Contains("btn_Reg_Ult_") Then
            ' Takes the highest active id of the table, again ignoring the value in the box.
            Localizar_Tabela_Padrao_1(0, Get_Table_Name(sender), pCampos, "Last", Clas_Main.Integracao.BD_Mcpse_Nss, pstr_Criterio)
        End If
    End Sub
    ''' <summary>
    ''' The SQL is assembled in fixed steps: FROM, the active filter plus the caller's criterion, an
    ''' optional id condition, then an optional ordering with a one-row limit. Only the first
    ''' returned row is read. A pstr_Navega value other than the four modes and Geral adds no id
    ''' condition and no ORDER BY. All active rows are then returned and whichever comes first fills
    ''' the boxes.
    ''' </summary>
    Public Shared Sub Localizar_Tabela_Padrao_1(ByVal pId As Double, pTabela As String, ByRef pCampos() As System.Windows.Forms.Control, Optional ByVal pstr_Navega As String = "Geral", Optional ByVal pDataBase As String = "", Optional ByVal pCriterio As String = "")     ' Localiza Registro com base no ID ou Navega através dos registros "Next", "Previous", "Last" ou "First".
        Dim sql As String = ""
        ' Released in the Finally block whether the query succeeds or throws.
        Dim res As New ADODB.Recordset

        Try
            ' A blank or whitespace-only database name falls back to the default schema of
            ' Clas_MySQL. Every caller in this class passes BD_Mcpse_Nss explicitly.
            If pDataBase.Trim = "" Then pDataBase = Clas_MySQL.MySql_Schema_Name

            ' The schema name goes in unquoted and the table name keeps its own backticks, giving
            ' for instance "SELECT * FROM <schema>.`altura`".
            sql = "SELECT * FROM " & pDataBase & "." & pTabela

            ' pCriterio is concatenated directly after `ativo` = 1. It must therefore be empty or
            ' begin with a space and AND, such as " AND `campo` = 2", for the statement to stay
            ' valid. It also comes before any id condition and ordering.
            sql &= " WHERE `ativo` = 1" & pCriterio

            If pstr_Navega = "Previous" Or pstr_Navega = "Geral" Or pstr_Navega = "Next" Then
                ' The nested IIf picks the operator: "<" for Previous, ">" for Next, and "=" for
                ' Geral. With pId 15 this appends " AND `id`  < 15", " AND `id`  > 15" or " AND
                ' `id`  = 15". The Double is turned into text by plain concatenation.
                sql &= " AND `id` " & IIf(pstr_Navega = "Previous", " < ", IIf(pstr_Navega = "Next", " > ", " = ")) & pId

            End If

            ' Descending order with LIMIT 0, 1 returns the single highest qualifying id. For
            ' Previous that is the nearest id below pId, and for Last it is the maximum active id.
            If pstr_Navega = "Previous" Or pstr_Navega = "Last" Then
                sql &= " ORDER BY `id` DESC LIMIT 0, 1"
            End If

            ' Ascending order gives the nearest id above pId for Next, or the minimum active id
            ' for First. Geral gets no ordering, since it already names one id.
            If pstr_Navega = "Next" Or pstr_Navega = "First" Then
                sql &= " ORDER BY `id` ASC LIMIT 0, 1"
            End If

            ' Rows are read only when Query_Consult reports success and the recordset is open.
            ' Otherwise the boxes stay untouched and no message is shown from this method.
            If Clas_MySQL.Query_Consult(sql, res, True, True) Then
                With res
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then

                            ' The three fields are written by position: id to index 0, id_aneel to
                            ' 1, descricao to 2. A NULL id shows as 0 and a NULL code or
                            ' description shows as empty. A control that is not a TextBox fails
                            ' the cast and ends in the error message below.
                            CType(pCampos(0), TextBox).Text = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                            CType(pCampos(1), TextBox).Text = IIf(IsDBNull(.Fields("id_aneel").Value), "", .Fields("id_aneel").Value)
                            CType(pCampos(2), TextBox).Text = IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value)

                        Else

                            ' An empty result is reported only for a direct id lookup. Navigating
                            ' past the first or last row finds nothing and silently leaves the
                            ' current values on screen.
                            If pstr_Navega = "Geral" Then

                                System.Windows.Forms.MessageBox.Show("Registro inválido, tente outro!", Clas_Main.Default_MessageBox_System,
                                                                       MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                                ' The reset happens only while the id box is enabled. It puts "0"
                                ' in the id box, empties the code box and returns focus so another
                                ' id can be typed. The description box is emptied as well.
                                If CType(pCampos(0), TextBox).Enabled Then
                                    CType(pCampos(0), TextBox).Text = "0"

                                    CType(pCampos(1), TextBox).Clear()
                                    CType(pCampos(2), TextBox).Clear()

                                    CType(pCampos(0), TextBox).Focus()
                                End If

                            End If
                        End If

                        ' Reached whenever the recordset was open, so it is closed whether or not
                        ' a row was found.
                        .Close()
                    End If
                End With
            End If

        Catch ex As Exception
            ' Any failure in building, running or reading the query ends here as a message box.
            ' The method does not rethrow, so callers cannot tell a failed lookup from a
            ' successful one.
            MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Drops the recordset reference on every path, including after an exception.
            res = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' pId is the id the caller last loaded. The lookup runs only when the typed value is a
    ''' positive number different from it, so leaving the box unchanged does not query again. For
    ''' example, with pId 7, text "7" does nothing and text "8" runs a Geral lookup for id 8.
    ''' </summary>
    Public Shared Sub Id_Sub_Tabelas_LostFocus(sender As Object, pId As Double, ByRef pCampos() As System.Windows.Forms.Control, Optional ByVal pstr_Criterio As String = "")
        ' Non-numeric text becomes 0 through IIf and so fails the > 0 test. Under late binding the
        ' numeric text is compared with 0 as a number.
        If IIf(IsNumeric(sender.Text), sender.Text, 0) > 0 Then
            If pId <> Convert.ToDouble(sender.text) Then
                Localizar_Tabela_Padrao_1(Convert.ToDouble(sender.Text), Get_Table_Name(sender), pCampos, "Geral", Clas_Main.Integracao.BD_Mcpse_Nss, pstr_Criterio)
            End If
        ElseIf sender.Text.ToString.Trim.Length = 0 Then
            ' Blank or whitespace-only text is normalised to "0", the same value the reset in
            ' Localizar_Tabela_Padrao_1 writes.
            sender.Text = "0"
        End If
    End Sub
    ''' <summary>
    ''' Takes the table name directly instead of deriving it from a control. It always queries
    ''' BD_Mcpse_Nss, and the mode defaults to Geral, an exact id lookup.
    ''' </summary>
    Public Shared Sub Localizar_Tabelas(pId As Double, pTabela As String, ByRef pCampos() As System.Windows.Forms.Control, Optional ByVal pstr_Navega As String = "Geral", Optional ByVal pstr_Criterio As String = "")
        Localizar_Tabela_Padrao_1(pId, pTabela, pCampos, pstr_Navega, Clas_Main.Integracao.BD_Mcpse_Nss, pstr_Criterio)
    End Sub

End Class
