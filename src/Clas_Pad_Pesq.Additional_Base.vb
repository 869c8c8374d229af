' Holds shared helpers for the search class. One strips control-name prefixes and phase or order
' suffixes to leave a base table name. Two report whether the vehicle and asset database names are
' set. Two read a wire count or phase count for a phase-connection type from its table in the main
' database.
Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main

Partial Public Class Clas_Pad_Pesq

#Region "BASE PADRÃO"
    Private Shared Function Normaliza_Table_Name(pTabela As String) As String

        ' Lower-cases the name before the case-sensitive replaces, and removes each token wherever
        ' it occurs, not only at the ends. "txt_id_" is removed before "txt_id" so the trailing
        ' underscore goes too. Example: "Txt_Id_Cabo_Fase_1" gives "cabo".
        Return pTabela.ToLower _
            .Replace("txt_id_", "").Replace("txt_id", "") _
            .Replace("btn_reg_prox_", "").Replace("btn_reg_ant_", "").Replace("btn_reg_pri_", "").Replace("btn_reg_ult_", "") _
            .Replace("btn_localiza_", "").Replace("lvw_", "").Replace("igl_", "") _
            .Replace("cbx_", "").Replace("pbx_", "").Replace("dwg_", "") _
            .Replace("_fase_1", "").Replace("_fase_2", "").Replace("_fase_3", "").Replace("_neutro", "") _
            .Replace("_primaria", "").Replace("_secundaria", "").Replace("_terciaria", "") _
            .Replace("_primario", "").Replace("_secundario", "").Replace("_terciario", "")

    End Function
#End Region

#Region "BASE ADICIONAL"

    Public Shared Function Valida_Existe_Bd_Veiculos() As Boolean

        ' Any non-blank configured name counts as present.
        Dim _Tabela As String = Integracao.BD_Veiculos

        If Not _Tabela.Trim = "" Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Shared Function Valida_Existe_Bd_Patrimonio() As Boolean

        Dim _Tabela As String = Integracao.BD_Imob
        If Not _Tabela.Trim = "" Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Shared Function Get_Qtd_Fios_Tipo_Fase_Conexao( _
                                                            ByVal pId_Tipo_Fase_Conexao As Double) As Integer

        ' The id is joined into the filter as text, so id 3 gives "id = 3". The fourth argument,
        ' 0, is passed as the fallback value.
        Return GetValorCampoTabela( _
            "`qt_fios`", _
            Integracao.BD_Falcon & "." & istrTabela_Tipo_Fase_Conexao, _
            "id = " & pId_Tipo_Fase_Conexao, _
            0, _
            True)

    End Function

    Public Shared Function Get_Qtd_Fases_Tipo_Fase_Conexao( _
                                                            ByVal pId_Tipo_Fase_Conexao As Double) As Integer

        Return GetValorCampoTabela( _
            "`qt_fases`", _
            Integracao.BD_Falcon & "." & istrTabela_Tipo_Fase_Conexao, _
            "id = " & pId_Tipo_Fase_Conexao, _
            0, _
            True)

    End Function

#End Region

End Class
