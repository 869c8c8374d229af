' Declares Prj_Parameters, a plain structure that groups a Double id with two string fields for
' Prj and for Type_Prj_Movto_Iten, plus a Double id and a name for a table. Being a Structure, it
' is copied on assignment.
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Clas_Funcoes
Imports System.Windows.Forms
Imports ADODB

Public Class Clas_Prj

#Region "Cls_Prj.vb"

#Region "Struct"

#Region "Struct Prj"

    Public Structure Prj_Parameters
        Public Property Id_Prj As Double
        Public Property Sg_Prj As String
        Public Property Ds_Prj As String

        Public Property Id_Type_Prj_Movto_Iten As Double
        Public Property Sg_Type_Prj_Movto_Iten As String
        Public Property Ds_Type_Prj_Movto_Iten As String

        Public Property Id_Table As Double
        Public Property Table_Name As String
    End Structure

#End Region

#End Region

#End Region


End Class
