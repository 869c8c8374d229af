' Lowercases control names and strips control-type prefixes to get field names, in two variants
' that differ on keeping "id_" and stripping "tssl_".
Imports GemBox.Spreadsheet
Imports System.Data.SqlClient
Imports Falcon_Sup.Funcoes
Imports Falcon_Sup.FuncoesSeg
Imports Falcon_Sup.FuncoesDate
Imports Falcon_Sup.FuncoesValidation
Imports Falcon_Sup.FuncoesExcel
Imports Falcon_Sup.FuncoesPDF
Imports Falcon_Sup.FuncoesTexto
Imports Falcon_Sup.FuncoesWebSite
Partial Public Module Mod_Ordem_Servico
#Region "[Grava_XXX]"

#End Region

#Region "[Monta_Combo]"


#End Region

#Region "[Funcoes]"

#End Region

#Region "Funcao>Preenche_Objeto"
    Private Function Normaliza_Campo(pCampo As String) As String
        ' "txt_id_" must be removed before "txt_", or "txt_id_cliente" would leave "id_cliente"
        ' instead of "cliente"; Replace removes every occurrence, not just a leading one.
        Return pCampo.ToLower.Replace("txt_id_", "").Replace("cbx_", "").Replace("dtp_", "").Replace("txt_", "")
    End Function

    Private Function Normaliza_Campo_Normal(pCampo As String) As String
        ' Here "txt_id_cliente" becomes "id_cliente", since only "txt_" is removed.
        Return pCampo.ToLower.Replace("txt_", "").Replace("cbx_", "").Replace("dtp_", "").Replace("tssl_", "")
    End Function
#End Region

End Module
