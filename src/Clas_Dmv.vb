''' <summary>
''' Holds the parameters of one movement in the nested Dmv_Parameters structure. Dmv_Parameters is a
''' Structure, so assigning it or passing it ByVal copies every field, and a change to the copy does
''' not reach the original. A value kept in a List must be read out, changed and written back,
''' because a property cannot be set directly on the element the indexer returns. Unset fields keep
''' the type defaults: 0 for the Double ids and Integer counts, Nothing for strings, and
''' Date.MinValue for dates, which is also what Nothing means for a Date. A date that was never
''' filled in, such as Dt_Retired on a point or the point-only dates on an equipment, therefore
''' reads as Date.MinValue, and a check for no date has to compare against that value. The ids are
''' Double with a default of 0, so an id of 0 cannot be told apart from one that was never set.
''' </summary>
Public Class Clas_Dmv
#Region " Estruturas "
    ''' <summary>
    ''' Parâmetros de Movimentação
    ''' </summary>
    Public Structure Dmv_Parameters
        ''' <summary>
        ''' Id da Movimentação mostrada
        ''' </summary>
        Public Property Id As Double
        ''' <summary>
        ''' Id da Movimentação Pai
        ''' </summary>
        Public Property Id_Parent As Double
        ''' <summary>
        ''' Regra de movimentação
        ''' </summary>
        Public Property Rule_Mov As String
        ''' <summary>
        ''' Id Tabela 
        ''' </summary>
        Public Property Id_Table As Double
        ''' <summary>
        ''' Sigla Tabela 
        ''' </summary>
        Public Property Sg_Table As String
        ''' <summary>
        ''' Descrição da Tabela 
        ''' </summary>
        Public Property Ds_Table As String
        ''' <summary>
        ''' Identificação da Unidade
        ''' </summary>
        Public Property Id_Unity As Double
        ''' <summary>
        ''' Instalação da Unidade (Apenas utilizado para Redirecionamento da Movimentação)
        ''' </summary>
        Public Property In_Unity As String
        ''' <summary>
        ''' Descrição da Unidade
        ''' </summary>
        Public Property Ds_Unity As String
        ''' <summary>
        ''' Identificação da Unidade do Transformador
        ''' </summary>
        Public Property Id_Unity_Transformer As Double
        ''' <summary>
        ''' Instalação da Unidade do Transformador (Apenas utilizado para Redirecionamento da Movimentação)
        ''' </summary>
        Public Property In_Unity_Transformer As String
        ''' <summary>
        ''' Descrição da Unidade do Transformador
        ''' </summary>
        Public Property Ds_Unity_Transformer As String
        ''' <summary>
        ''' Identificação da Unidade do Compensador de Reativos
        ''' </summary>
        Public Property Id_Unity_Compesator_Reactive As Double
        ''' <summary>
        ''' Instalação da Unidade do Compensador de Reativos (Apenas utilizado para Redirecionamento da Movimentação)
        ''' </summary>
        Public Property In_Unity_Compesator_Reactive As String
        ''' <summary>
        ''' Descrição da Unidade do Compensador de Reativos
        ''' </summary>
        Public Property Ds_Unity_Compesator_Reactive As String
        ''' <summary>
        ''' Identificação da Unidade do Seccinador
        ''' </summary>
        Public Property Id_Unity_Disconnector As Double
        ''' <summary>
        ''' Instalação da Unidade do Seccinador (Apenas utilizado para Redirecionamento da Movimentação)
        ''' </summary>
        Public Property In_Unity_Disconnector As String
        ''' <summary>
        ''' Descrição da Unidade do Seccinador
        ''' </summary>
        Public Property Ds_Unity_Disconnector As String
        ''' <summary>
        ''' Identificação da Unidade do Regulador
        ''' </summary>
        Public Property Id_Unity_Regulator As Double
        ''' <summary>
        ''' Instalação da Unidade do Regulador (Apenas utilizado para Redirecionamento da Movimentação)
        ''' </summary>
        Public Property In_Unity_Regulator As String
        ''' <summary>
        ''' Descrição da Unidade do Regulador
        ''' </summary>
        Public Property Ds_Unity_Regulator As String
        ''' <summary>
        ''' Data de Movimentação
        ''' </summary>
        Public Property Dt_Moviment As Date
        ''' <summary>
        ''' Identificação do Tipo de Equipamento da Movimentação
        ''' </summary>
        Public Property Id_Type_Eq_Movement As Double
        ''' <summary>
        ''' Sigla do Tipo de Equipamento da Movimentação
        ''' </summary>
        Public Property Sg_Type_Eq_Movement As String
        ''' <summary>
        ''' Descrição do Tipo de Equipamento da Movimentação
        ''' </summary>
        Public Property Ds_Type_Eq_Movement As String
        ''' <summary>
        ''' Identificação do Tipo de Motivo da Movimentação
        ''' </summary>
        Public Property Id_Type_Motive_Moviment As Double
        ''' <summary>
        ''' Sigla do Tipo de Motivo da Movimentação
        ''' </summary>
        Public Property Sg_Type_Motive_Moviment As String
        ''' <summary>
        ''' Descrição do Tipo de Motivo da Movimentação
        ''' </summary>
        Public Property Ds_Type_Motive_Moviment As String
        ''' <summary>
        ''' Identificação do Tipo de Ponto de Movimentação
        ''' </summary>
        Public Property Id_Type_Pnt_Movement As Double
        ''' <summary>
        ''' Sigla do Tipo de Ponto de Movimentação
        ''' </summary>
        Public Property Sg_Type_Pnt_Movement As String
        ''' <summary>
        ''' Descrição do Tipo de Ponto de Movimentação
        ''' </summary>
        Public Property Ds_Type_Pnt_Movement As String
        ''' <summary>
        ''' Identificação da Classificação do Tipo de Ponto de Movimentação
        ''' </summary>
        Public Property Id_Type_Pnt_Mov_Clas As Double
        ''' <summary>
        ''' Sigla da Classificação do Tipo de Ponto de Movimentação
        ''' </summary>
        Public Property Sg_Type_Pnt_Mov_Clas As String
        ''' <summary>
        ''' Descrição da Classificação do Tipo de Ponto de Movimentação
        ''' </summary>
        Public Property Ds_Type_Pnt_Mov_Clas As String
        ''' <summary>
        ''' Identificação do Tipo de Causa do Ponto de Movimentação
        ''' </summary>
        Public Property Id_Type_Pnt_Causes As Double
        ''' <summary>
        ''' Sigla do Tipo de Causa do Ponto de Movimentação
        ''' </summary>
        Public Property Sg_Type_Pnt_Causes As String
        ''' <summary>
        ''' Descrição do Tipo de Causa do Ponto de Movimentação
        ''' </summary>
        Public Property Ds_Type_Pnt_Causes As String
        ''' <summary>
        ''' Identificação do Tipo de Movimentação Não Executa
        ''' </summary>
        Public Property Id_Type_Unc_Movement As Double
        ''' <summary>
        ''' Sigla do Tipo de Movimentação Não Executa
        ''' </summary>
        Public Property Sg_Type_Unc_Movement As String
        ''' <summary>
        ''' Descrição do Tipo de Movimentação Não Executa
        ''' </summary>
        Public Property Ds_Type_Unc_Movement As String
        ''' <summary>
        ''' Movimentação Desativa o Ponto
        ''' </summary>
        Public Property Deactivates As Boolean
        ''' <summary>
        ''' Observação da Movimentação
        ''' </summary>
        Public Property Observation As String
        ''' <summary>
        ''' Validação da Movimentação
        ''' </summary>
        Public Property Validation As String
        ''' <summary>
        ''' Noção da Movimentação
        ''' </summary>
        Public Property Notion As String
        ''' <summary>
        ''' Id do Padrão de Projeto
        ''' </summary>
        Public Property Id_Pat As Double
        ''' <summary>
        ''' Descrição do Padrão de Projeto
        ''' </summary>
        Public Property Ds_Pat As String
        ''' <summary>
        ''' Id do Detalhamento do Padrão
        ''' </summary>
        Public Property Id_Pat_Det As Double
        ''' <summary>
        ''' Modelo do Padrão
        ''' </summary>
        Public Property Pat_Model As String
        ''' <summary>
        ''' Ordem do Padrão
        ''' </summary>
        Public Property Pat_Orden As String
        ''' <summary>
        ''' SubOrdem do Padrão
        ''' </summary>
        Public Property Pat_Sub_Orden As String
        ''' <summary>
        ''' Projeto
        ''' </summary>
        Public Property Id_Prj As Double
        ''' <summary>
        ''' Sigla do Projeto
        ''' </summary>
        Public Property Sg_Prj As String
        ''' <summary>
        ''' Descrição do Projeto
        ''' </summary>
        Public Property Ds_Prj As String
        ''' <summary>
        ''' Fase do Projeto
        ''' </summary>
        Public Property Id_Sequence_Os As Double
        ''' <summary>
        ''' Protocolo
        ''' </summary>
        Public Property Protocol As Double
        ''' <summary>
        ''' SubProtocolo
        ''' </summary>
        Public Property SubProtocol As Integer
        ''' <summary>
        ''' Id da Região
        ''' </summary>
        Public Property Id_Region As Double
        ''' <summary>
        ''' Sigla da Região
        ''' </summary>
        Public Property Sg_Region As String
        ''' <summary>
        ''' Descrição da Região
        ''' </summary>
        Public Property Ds_Region As String
        ''' <summary>
        ''' Id do Proprietário
        ''' </summary>
        Public Property Id_Proprietary As Double
        ''' <summary>
        ''' Sigla do Proprietário
        ''' </summary>
        Public Property Sg_Proprietary As String
        ''' <summary>
        ''' Descrição do Proprietário
        ''' </summary>
        Public Property Ds_Proprietary As String
        ''' <summary>
        ''' Tipo Situação Movimentação
        ''' </summary>
        Public Property Id_Type_Situation_Dmv As Double
        ''' <summary>
        ''' Sigla do Tipo Situação Movimentação
        ''' </summary>
        Public Property Sg_Type_Situation_Dmv As String
        ''' <summary>
        ''' Descrição do Tipo Situação Movimentação
        ''' </summary>
        Public Property Ds_Type_Situation_Dmv As String
        ''' <summary>
        ''' Id do Relatório
        ''' </summary>
        Public Property Id_Report As Double
        ''' <summary>
        ''' Id do Relatório Origem do Estoque
        ''' </summary>
        Public Property Id_Report_Warehouse As Double
        ''' <summary>
        ''' Descrição do Relatório Origem do Estoque
        ''' </summary>
        Public Property Ds_Report_Warehouse As String
        ''' <summary>
        ''' Id do Estoque de Saída
        ''' </summary>
        Public Property Id_Out_Warehouse As Double
        ''' <summary>
        ''' Descrição do Estoque de Saída
        ''' </summary>
        Public Property Ds_Out_Warehouse As String
        ''' <summary>
        ''' Id da Tabela de Situação
        ''' </summary>
        Public Property Id_Situation_Table As Double
        ''' <summary>
        ''' Sigla da Tabela de Situação
        ''' </summary>
        Public Property Sg_Situation_Table As String
        ''' <summary>
        ''' Descrição da Tabela de Situação
        ''' </summary>
        Public Property Ds_Situation_Table As String
        ''' <summary>
        ''' Id da Tabela de Posição
        ''' </summary>
        Public Property Id_Position_Table As Double
        ''' <summary>
        ''' Sigla da Tabela de Posição
        ''' </summary>
        Public Property Sg_Position_Table As String
        ''' <summary>
        ''' Descrição da Tabela de Posição
        ''' </summary>
        Public Property Ds_Position_Table As String
        ''' <summary>
        ''' Data de Instalação do Equipamento (Apenas para Equipamentos)
        ''' </summary>
        Public Property Dt_Install As Date
        ''' <summary>
        ''' Data de Retirada do Equipamento (Apenas para Equipamentos)
        ''' </summary>
        Public Property Dt_Retired As Date
        ''' <summary>
        ''' Data de Retirada do Equipamento (Apenas para Pontos)
        ''' </summary>
        Public Property Dt_Conection As Date
        ''' <summary>
        ''' Data de Desligamento do Equipamento (Apenas para Pontos)
        ''' </summary>
        Public Property Dt_Turn_Off As Date
        ''' <summary>
        ''' Data de Desativação do Ponto (Apenas para Pontos)
        ''' </summary>
        Public Property Dt_Deactivates As Date
        ''' <summary>
        ''' Id Material Estoque Fase
        ''' </summary>
        Public Property Id_Material_Warehouse As Double
        ''' <summary>
        ''' Descrição Material Estoque Fase
        ''' </summary>
        Public Property Ds_Material_Warehouse As String
        ''' <summary>
        ''' Id Material Estoque Fase
        ''' </summary>
        Public Property Id_Material_Warehouse_Phase As Double
        ''' <summary>
        ''' Descrição da Material Estoque Fase
        ''' </summary>
        Public Property Ds_Material_Warehouse_Phase As String
        ''' <summary>
        ''' Id Material Estoque Neutro
        ''' </summary>
        Public Property Id_Material_Warehouse_Neutral As Double
        ''' <summary>
        ''' Descrição da Material Estoque Neutro
        ''' </summary>
        Public Property Ds_Material_Warehouse_Neutral As String
        ''' <summary>
        ''' Valor em Kilometros
        ''' </summary>
        Public Property Vl_Length As Double
        ''' <summary>
        ''' Valor em Total KM
        ''' </summary>
        Public Property Vl_Total_Length As Double
        ''' <summary>
        ''' Valor Extra em Kilometros
        ''' </summary>
        Public Property Vl_Length_Extra As Double
        ''' <summary>
        ''' Valor Total em Quilometros Fase
        ''' </summary>
        Public Property Vl_Total_Kilo_Phase As Double
        ''' <summary>
        ''' Valor Total em Quilometros Neutro
        ''' </summary>
        Public Property Vl_Total_Kilo_Neutral As Double
        ''' <summary>
        ''' Valor em Quilometros da Malha
        ''' </summary>
        Public Property Vl_Kilometer_Grid As Double
        ''' <summary>
        ''' Identificação do Tipo Segmento Condutor
        ''' </summary>
        Public Property Id_Segment_Conductor As Double
        ''' <summary>
        ''' Sigla and description that go with Id_Segment_Conductor. They are separate fields, and
        ''' the structure itself does not keep the three in agreement.
        ''' </summary>
        Public Property Sg_Segment_Conductor As String
        Public Property Ds_Segment_Conductor As String
        ''' <summary>
        ''' Amount_Yarn and Amount_Phases are Integer, unlike the Double ids above. When not set
        ''' they read 0, the same as an explicit zero.
        ''' </summary>
        Public Property Amount_Yarn As Integer
        Public Property Amount_Phases As Integer
        ''' <summary>
        ''' These identifiers are strings, so leading zeros and letters stay as given. When not set
        ''' they are Nothing, not "".
        ''' </summary>
        Public Property Identifier_Zone As String
        Public Property Identifier_Book As String
        Public Property Identifier_Account As String
        ''' <summary>
        ''' Integer. When not set it reads 0, the same as an explicit zero.
        ''' </summary>
        Public Property Amount_Unity As Integer
    End Structure
#End Region

End Class
