Imports System.Text.RegularExpressions

''' <summary>
''' The rules that turn the names of a form's controls into the tables and columns they stand for:
''' a control is named after its kind and its column (Txt_Id_Regiao, Btn_Localiza_Regiao,
''' Cbx_Poste_Fase_1, Dwg_Poste, ...).
''' </summary>
Partial Public Module Mod_Head

    ''' <summary>First segments that name a control's kind, dropped from control names.</summary>
    Private ReadOnly Control_Prefixes As String() = {"txt", "btn", "cbx", "cmb", "chk", "dtp", "msk", "mtb", "nud", "rdb", "lst", "lbl", "lvw", "igl",
                                                     "pbx", "pcbx", "pic", "dwg", "dgv", "tssl", "tsb", "sts", "pnl", "gbx", "grp", "frm"}

    ''' <summary>Actions that follow Btn_ in the buttons of a lookup group (Btn_Localiza_Regiao, Btn_Reg_Pri_Regiao, ...).</summary>
    Private ReadOnly Button_Actions As String() = {"reg_pri_", "reg_ant_", "reg_prox_", "reg_ult_", "localiza_", "cadastro_"}

    ''' <summary>Kinds of the boxes of a lookup group (Txt_Id_, Txt_Sg_, Txt_In_, Txt_Vl_, Txt_Ds_).</summary>
    Private ReadOnly Field_Kinds As String() = {"id_", "sg_", "in_", "vl_", "ds_"}

    ''' <summary>Whole segments that tell one copy of a lookup from another on the same form (_Fase_1, _Neutro, _Primaria, ...).</summary>
    Private ReadOnly Position_Suffix As New Regex("_(fase_[123]|neutro|primari[ao]|secundari[ao]|terciari[ao])(?=_|$)")

    ''' <summary>The name lowercased, trimmed and without backticks.</summary>
    Private Function Plain_Name(ByVal Name As String) As String
        Return If(Name, "").Replace("`", "").Trim.ToLower
    End Function

    ''' <summary>The plain name without its control kind; Kind receives the kind dropped ("" when none).</summary>
    Private Function Without_Control_Prefix(ByVal Name As String, ByRef Kind As String) As String
        Dim Value As String = Plain_Name(Name)
        Dim Pos As Integer = Value.IndexOf("_"c)
        Kind = ""
        If Pos > 0 AndAlso Control_Prefixes.Contains(Value.Substring(0, Pos)) Then
            Kind = Value.Substring(0, Pos)
            Value = Value.Substring(Pos + 1)
        End If
        Return Value
    End Function

    ''' <summary>The table part of a name: control kind, button action and box kind (or a leading id_) dropped.</summary>
    Private Function Table_Part(ByVal Name As String) As String
        Dim Kind As String = ""
        Dim Value As String = Without_Control_Prefix(Name, Kind)
        Dim Leads As String() = If(Kind = "btn", Button_Actions, If(Kind = "txt", Field_Kinds, {"id_"}))
        If Kind = "txt" AndAlso Value = "id" Then Return ""
        For Each Lead As String In Leads
            If Value.StartsWith(Lead) Then Return Value.Substring(Lead.Length)
        Next
        Return Value
    End Function

    ''' <summary>
    ''' The table a control stands for, e.g. Txt_Id_Regiao, Btn_Localiza_Regiao and Btn_Reg_Pri_Regiao
    ''' give "regiao", Cbx_Poste_Fase_1 gives "poste", Txt_Id_Cep_Bairro gives "cep_bairro". A table
    ''' or column name passes through lowercased ("id_regiao" gives "regiao").
    ''' </summary>
    Public Function Normalize_Table_Name(ByVal Control_Name As String) As String
        Return Position_Suffix.Replace(Table_Part(Control_Name), "")
    End Function

    ''' <summary>As Normalize_Table_Name, keeping the position segments: Btn_Localiza_Poste_Fase_1 gives "poste_fase_1".</summary>
    Public Function Normalize_Table_Name_Special(ByVal Control_Name As String) As String
        Return Table_Part(Control_Name)
    End Function

    ''' <summary>The column a control stands for: its name lowercased without the control kind (Txt_Id_Regiao gives "id_regiao").</summary>
    Public Function Normalize_Column_Name(ByVal Control_Name As String) As String
        Return Without_Control_Prefix(Control_Name, "")
    End Function

    ''' <summary>The name lowercased without its position segments, control kind kept (Txt_Id_Poste_Fase_1 gives "txt_id_poste").</summary>
    Public Function Normalize_Column_Name_Special(ByVal Control_Name As String) As String
        Return Position_Suffix.Replace(Plain_Name(Control_Name), "")
    End Function

    ''' <summary>The table a column refers to: "id_regiao" gives "regiao", "id_poste_fase_1" gives "poste".</summary>
    Public Function Normalize_Table_Name_In_Column_Name(ByVal Column_Name As String) As String
        Dim Value As String = Plain_Name(Column_Name)
        If Value.StartsWith("id_") Then Value = Value.Substring(3)
        Return Position_Suffix.Replace(Value, "")
    End Function

End Module
