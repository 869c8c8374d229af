''' <summary>
''' Classe que Controla os Colaboradores Mobilizados pela Equipe
''' </summary>
Public Class Clas_Equipe_Colaborador
#Region " Propriedades "
    ''' <summary>
    ''' Identificação da Equipe
    ''' </summary>
    Public Property idbl_Id_Equipe As Double = 0
    ''' <summary>
    ''' Identificação do Colaborador
    ''' </summary>
    Public Property idbl_Id_Colaborador As Double = 0
    ''' <summary>
    ''' Sigla do Colaborador
    ''' </summary>
    Public Property istr_Sg_Colaborador As String = ""
    ''' <summary>
    ''' Descrição do Colaborador
    ''' </summary>
    Public Property istr_Ds_Colaborador As String = ""
#End Region

#Region " Construtores "
    ''' <summary>
    ''' Declaring this constructor removes the implicit parameterless one, so every instance is
    ''' created with all four values. The property initializers (0 and "") run first and are then
    ''' overwritten, so passing Nothing for Sg_Colaborador or Ds_Colaborador stores Nothing, not "".
    ''' </summary>
    Public Sub New(ByVal Id_Equipe As Double, ByVal Id_Colaborador As Double, _
                   ByVal Sg_Colaborador As String, ByVal Ds_Colaborador As String)
        idbl_Id_Equipe = Id_Equipe
        idbl_Id_Colaborador = Id_Colaborador
        istr_Sg_Colaborador = Sg_Colaborador
        istr_Ds_Colaborador = Ds_Colaborador
    End Sub
#End Region

End Class
