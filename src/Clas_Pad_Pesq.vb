Partial Public Class Clas_Pad_Pesq

#Region "Tabela"


#End Region

End Class
