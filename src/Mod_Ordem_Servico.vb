' Builds filter fragments that select service orders by the combination of their `projeto`,
' `agendamento` and `operacao` column values, and loads a grid using one of those filters. The
' loader takes the table name from the grid control's own name, so each grid is tied to a table
' through its name.
Imports System.Windows.Forms
Imports Falcon_Sup
Imports ADODB
Imports GemBox.Spreadsheet

Partial Public Module Mod_Ordem_Servico

#Region "Constantes de definição de tipos"
    'Situacao OS
    Private ReadOnly iint_Tipo_Situacao_Os_Incluida As Integer = 1
    Private ReadOnly iint_Tipo_Situacao_Os_Concluida As Integer = 2
    Private ReadOnly iint_Tipo_Situacao_Os_Cancelada As Integer = 3

    'Situacao Sub-OS
    Private ReadOnly iint_Tipo_Situacao_Sub_Os_Pendente As Integer = 1
    ''' <summary>
    ''' Sub-OS status codes are the integers 1 to 9, while the OS status codes above reuse 1 to 3,
    ''' so a value alone does not show which set it belongs to.
    ''' </summary>
    Private ReadOnly iint_Tipo_Situacao_Sub_Os_Enviada_Projeto As Integer = 2
    Private ReadOnly iint_Tipo_Situacao_Sub_Os_Encerrado_Projeto As Integer = 3
    Private ReadOnly iint_Tipo_Situacao_Sub_Os_Liberada_Operacao As Integer = 4
    Private ReadOnly iint_Tipo_Situacao_Sub_Os_Em_Operacao As Integer = 5
    Private ReadOnly iint_Tipo_Situacao_Sub_Os_Fim_Operacao As Integer = 6
    Private ReadOnly iint_Tipo_Situacao_Sub_Os_Aprovada As Integer = 7
    Private ReadOnly iint_Tipo_Situacao_Sub_Os_Reprovada As Integer = 8
    Private ReadOnly iint_Tipo_Situacao_Sub_Os_Cancelada As Integer = 9
#End Region

#Region "Métodos de Listagem de dados"

    Public Function Get_Operacao_Criterio_Os_Pendente() As String

        ' The fragment uses backtick-quoted column names and requires all three flags to be 0.
        Get_Operacao_Criterio_Os_Pendente = "`projeto` = 0 " &
                                            "AND `agendamento` = 0 " &
                                            "AND `operacao` = 0"

    End Function

    Public Function Get_Operacao_Criterio_OS_Projeto() As String

        ' This differs from the pending filter only in requiring projeto = 1.
        Get_Operacao_Criterio_OS_Projeto = "`projeto` = 1 " &
                                           "AND `agendamento` = 0 " &
                                           "AND `operacao` = 0"

    End Function

    Public Function Get_Operacao_Criterio_OS_Liberada() As String

        ' Agendamento is not checked here, so a row with projeto = 0, operacao = 1 and agendamento
        ' = 1 matches both this filter and the scheduling filter.
        Get_Operacao_Criterio_OS_Liberada = "`projeto` IN(0, 2) " &
                                            "AND `operacao` = 1"

    End Function

    Public Function Get_Operacao_Criterio_OS_Operacao() As String

        Get_Operacao_Criterio_OS_Operacao = "`projeto` IN(0, 2) " &
                                            "AND `operacao` = 2"

    End Function

    Public Function Get_Operacao_Criterio_OS_Agendamento() As String

        ' A row with projeto = 2, operacao = 0 and agendamento = 1 matches only this filter among
        ' the five.
        Get_Operacao_Criterio_OS_Agendamento = "`projeto` IN(0, 2) " &
                                               "AND `operacao` IN(0, 1, 2) " &
                                               "AND `agendamento` = 1"

    End Function

    ''' <summary>
    ''' Renaming the grid control changes which table is read, and the columns are resized only
    ''' after the fill, so they fit the loaded rows.
    ''' </summary>
    Public Sub Load_DataGridView_Operacao_Os(ByRef pDataGridView As DataGridView, pCriterio As String, pCriterio_Fixo As String)

        ' Define a Tabela
        Carrega_DataGrid_Fill(pDataGridView,
                              Clas_Main.Integracao.BD_Falcon,
                              Clas_Main.Integracao.BD_Falcon,
                              Normalize_Table_Name(pDataGridView.Name.ToString()),
                              pCriterio,
                              pCriterio_Fixo)

        ' Redimensiona as Colunas
        pDataGridView.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)

    End Sub

#End Region

End Module
