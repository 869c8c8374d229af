' Finds controls by name anywhere under a parent control and reads or writes their values, builds
' one title text from a form-parameter object, and holds a long list of read-only text constants.
' The constants name buttons, actions, navigation steps, forms, controls, schemas, columns and
' tables. Every lookup calls Controls.Find with searchAllChildren set to True and then keeps only
' controls of one expected type, ignoring same-named controls of other types. The setters write to
' every match. The value getters keep the last match, while the grid getter stops at the first.
' All members are Shared and keep no state between calls, so they can be called in any order.
' Typed getters fall back to 0 or the default Date when nothing usable is found.
Imports ADODB
Imports System.Data.OleDb
Imports System.Windows.Forms

Partial Public Class Clas_Objetos

#Region "Objetos"

    ''' <summary>
    ''' Writes Value into every DateTimePicker whose Name equals Field at any depth under
    ''' Control_Owner; controls of other types with that name are skipped, and nothing happens when
    ''' no control matches. Control_Owner is ByRef but never reassigned, so the caller's variable is
    ''' unchanged. DateTimePicker throws ArgumentOutOfRangeException for values outside its
    ''' MinDate..MaxDate range, so passing the default Date (1 Jan 0001) fails instead of clearing
    ''' the picker.
    ''' </summary>
    Public Shared Sub Set_Value_Field_Value_DateTimePicker(ByRef Control_Owner As Control, Field As String, Value As Date)
        Dim Lista_Ctrl As Control() = Nothing

        ' True makes Find search nested containers too, so a picker inside a GroupBox or Panel is
        ' still found. Find returns an empty array, not Nothing, when no name matches.
        Lista_Ctrl = Control_Owner.Controls.Find(Field, True)
        ' The length is converted implicitly to Boolean, so any count above zero enters the loop;
        ' an empty result simply skips it.
        If Lista_Ctrl.Length Then
            Dim lo_Field_Value As Control
            For Each lo_Field_Value In Lista_Ctrl
                ' There is no Exit For, so if several pickers share the name, each of them
                ' receives the same value.
                If TypeOf lo_Field_Value Is DateTimePicker Then DirectCast(lo_Field_Value, DateTimePicker).Value = Value
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes Id as text into every TextBox named Field under Control_Owner, including nested ones;
    ''' other control types with that name are left alone. The Double becomes a string by implicit
    ''' conversion in the current culture, so 42 shows as "42" and 3.5 as "3.5" or "3,5", depending
    ''' on the decimal separator in effect. With no match the method does nothing.
    ''' </summary>
    Public Shared Sub Set_Value_Field_Id(ByRef Control_Owner As Control, Field As String, Id As Double)
        Dim Lista_Ctrl As Control() = Nothing

        Lista_Ctrl = Control_Owner.Controls.Find(Field, True)
        If Lista_Ctrl.Length Then
            Dim lo_Field_Value As Control
            For Each lo_Field_Value In Lista_Ctrl
                ' Every matching TextBox is overwritten; duplicates with the same name all end up
                ' showing the same id.
                If TypeOf lo_Field_Value Is TextBox Then DirectCast(lo_Field_Value, TextBox).Text = Id
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the Text of a TextBox named Field as Object, or Nothing when no TextBox of that name
    ''' exists under Control_Owner. An empty box yields an empty string, not Nothing, so a caller
    ''' can tell a missing control from a blank one. When several TextBoxes share the name, the loop
    ''' keeps overwriting Resultado, so the last one in Find's order wins.
    ''' </summary>
    Public Shared Function Get_Value_Field(ByRef Control_Owner As Control, Field As String) As Object
        ' Starting at Nothing keeps the "no TextBox found" case apart from any text value,
        ' including empty text.
        Dim Resultado As Object = Nothing
        Dim Lista_Ctrl As Control() = Nothing

        Lista_Ctrl = Control_Owner.Controls.Find(Field, True)
        If Lista_Ctrl.Length Then
            Dim lo_Field_Value As Control
            For Each lo_Field_Value In Lista_Ctrl
                If TypeOf lo_Field_Value Is TextBox Then Resultado = DirectCast(lo_Field_Value, TextBox).Text
            Next
        End If

        Return Resultado
    End Function

    ''' <summary>
    ''' Reads a TextBox named Field as a whole number and returns 0 when no TextBox matches or its
    ''' text is not numeric. "12" gives 12, while "abc" and "" give 0. Numeric text with a fraction
    ''' is converted to Long with rounding to even, so "3.7" gives 4 and "2.5" gives 2. Text that
    ''' passes IsNumeric but lies outside the Long range makes the conversion throw
    ''' OverflowException. The last matching TextBox decides the result.
    ''' </summary>
    Public Shared Function Get_Value_Field_Id(ByRef Control_Owner As Control, Field As String) As Long
        Dim Resultado As Long = 0
        Dim Lista_Ctrl As Control() = Nothing

        Lista_Ctrl = Control_Owner.Controls.Find(Field, True)
        If Lista_Ctrl.Length Then
            Dim lo_Field_Value As Control
            For Each lo_Field_Value In Lista_Ctrl
                ' IIf returns Object and evaluates both branches; both only read the same Text, so
                ' that has no side effect. The chosen branch is converted to Long on assignment.
                ' IsNumeric and the conversion both follow the current culture's separators.
                If TypeOf lo_Field_Value Is TextBox Then Resultado = IIf(IsNumeric(DirectCast(lo_Field_Value, TextBox).Text), DirectCast(lo_Field_Value, TextBox).Text, 0)
            Next
        End If

        Return Resultado
    End Function

    ''' <summary>
    ''' Same lookup and fallback as the id getter, but the result is a Double and keeps its
    ''' fraction. Where the decimal separator is a dot, "12.5" reads as 12.5. Non-numeric text,
    ''' empty text and a missing TextBox all give 0. The last matching TextBox decides the result.
    ''' </summary>
    Public Shared Function Get_Value_Field_XY(ByRef Control_Owner As Control, Field As String) As Double
        Dim Resultado As Double = 0
        Dim Lista_Ctrl As Control() = Nothing

        Lista_Ctrl = Control_Owner.Controls.Find(Field, True)
        If Lista_Ctrl.Length Then
            Dim lo_Field_Value As Control
            For Each lo_Field_Value In Lista_Ctrl
                ' Because the fallback is 0, a returned 0 cannot be told apart from a box that is
                ' missing, empty, non-numeric or really holding zero.
                If TypeOf lo_Field_Value Is TextBox Then Resultado = IIf(IsNumeric(DirectCast(lo_Field_Value, TextBox).Text), DirectCast(lo_Field_Value, TextBox).Text, 0)
            Next
        End If

        Return Resultado
    End Function

    ''' <summary>
    ''' Returns the Value of a DateTimePicker named Field, searching nested containers. When no
    ''' picker has that name, the result stays at the Date default, 1 Jan 0001 00:00, and callers
    ''' can test for that value to detect a missing control. The last matching picker wins when
    ''' several share the name.
    ''' </summary>
    Public Shared Function Get_Value_Field_Date(ByRef Control_Owner As Control, Field As String) As Date
        ' Assigning Nothing to a Date gives its default value, not a null reference, so the
        ' function never returns Nothing.
        Dim Resultado As Date = Nothing
        Dim Lista_Ctrl As Control() = Nothing

        Lista_Ctrl = Control_Owner.Controls.Find(Field, True)
        If Lista_Ctrl.Length Then
            Dim lo_Field_Value As Control
            For Each lo_Field_Value In Lista_Ctrl
                ' DateTimePicker.Value is already a Date, so IsDate accepts it and the picker's
                ' value is what gets stored.
                If TypeOf lo_Field_Value Is DateTimePicker Then Resultado = IIf(IsDate(DirectCast(lo_Field_Value, DateTimePicker).Value), DirectCast(lo_Field_Value, DateTimePicker).Value, 0)
            Next
        End If

        Return Resultado
    End Function

    ''' <summary>
    ''' Builds a text describing project, patrimony and type from Parameters_Forms. It returns an
    ''' empty string when the argument is Nothing or Id_Project is zero or negative. Text members
    ''' that are Nothing become empty text, while the three ids are printed as they are. Example:
    ''' Id_Project 7, Sg_Project "ABC", Ds_Project Nothing, Id_Pat 3, Ds_Pat "X",
    ''' Id_Tipo_Prj_Movto_Item 2, Sg_Tipo_Prj_Movto_Item Nothing, Ds_Tipo_Prj_Movto_Item "Y" gives "
    ''' ( Projeto ID: 7 - ABC -  / Patrimônio: 3 - X / Tipo: 2 -  - Y ) ".
    ''' </summary>
    Public Shared Function Get_Title_Project_In_Form(Parameters_Forms As Clas_Forms.Call_Forms) As String
        Dim Str_Title As String = String.Empty
        If Not IsNothing(Parameters_Forms) Then
            ' Only a positive project id produces a title; Id_Pat and the type id are not checked
            ' and are printed even when zero.
            If Parameters_Forms.Id_Project > 0 Then
                ' The result starts and ends with a space, so it can be appended straight after
                ' other text without adding a separator. Each IIf evaluates both branches, which
                ' is harmless here because each branch only reads a property or a literal.
                Str_Title = " ( Projeto ID: " & Parameters_Forms.Id_Project & " - " & IIf(IsNothing(Parameters_Forms.Sg_Project), "", Parameters_Forms.Sg_Project) & " - " & IIf(IsNothing(Parameters_Forms.Ds_Project), "", Parameters_Forms.Ds_Project) & " / " &
                            "Patrimônio: " & Parameters_Forms.Id_Pat & " - " & IIf(IsNothing(Parameters_Forms.Ds_Pat), "", Parameters_Forms.Ds_Pat) & " / " &
                            "Tipo: " & Parameters_Forms.Id_Tipo_Prj_Movto_Item & " - " & IIf(IsNothing(Parameters_Forms.Sg_Tipo_Prj_Movto_Item), "", Parameters_Forms.Sg_Tipo_Prj_Movto_Item) & " - " & IIf(IsNothing(Parameters_Forms.Ds_Tipo_Prj_Movto_Item), "", Parameters_Forms.Ds_Tipo_Prj_Movto_Item) & " ) "
            End If
        End If

        Return Str_Title
    End Function

    ''' <summary>
    ''' Returns a DataGridView named Value_Name under Control_Owner, searching nested containers, or
    ''' Nothing when none matches. A blank or whitespace-only name returns Nothing without
    ''' searching. Value_Name must not be Nothing, because Trim is called on it directly.
    ''' </summary>
    Public Shared Function Get_DataGridView(ByRef Control_Owner As Control, Value_Name As String) As DataGridView
        Dim Resultado As DataGridView = Nothing
        Dim Lista_Ctrl As Control() = Nothing

        ' Trim is used only for the emptiness test; the untrimmed Value_Name goes to Find, so a
        ' name with surrounding spaces is searched exactly as written.
        If Value_Name.Trim.Length > 0 Then
            Lista_Ctrl = Control_Owner.Controls.Find(Value_Name, True)
            If Lista_Ctrl.Length Then
                Dim vls_Grid As Control
                For Each vls_Grid In Lista_Ctrl
                    If TypeOf vls_Grid Is DataGridView Then
                        ' The implicit narrowing from Control to DataGridView depends on the
                        ' TypeOf check just above; without that check, a same-named control of
                        ' another type would raise InvalidCastException here.
                        Resultado = vls_Grid
                        ' Unlike the value getters, this keeps the first grid in Find's order, and
                        ' any later grid with the same name is ignored.
                        Exit For
                    End If
                Next
            End If
        End If

        Return Resultado
    End Function

#End Region

    ''' <summary>
    ''' Each CO_ property below is Shared and ReadOnly with no backing field. Its getter returns the
    ''' same literal on every call, so the values cannot change at run time, and any comparison
    ''' against them must match the exact text and case shown.
    ''' </summary>
    Public Shared ReadOnly Property CO_Btn_Search As String
        Get
            Return "localiza"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Btn_First As String
        Get
            Return "reg_pri"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Btn_Previous As String
        Get
            Return "reg_ant"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Btn_Next As String
        Get
            Return "reg_prox"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Btn_Last As String
        Get
            Return "reg_ult"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Btn_Registration As String
        Get
            Return "cadastro"
        End Get
    End Property

    ''' <summary>
    ''' The Manager variants use different strings from the CO_Btn_ set above, such as "localizar"
    ''' against "localiza" and "primeiro" against "reg_pri", so the two sets are not
    ''' interchangeable.
    ''' </summary>
    Public Shared ReadOnly Property CO_Btn_Manager_Search As String
        Get
            Return "localizar"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Btn_Manager_First As String
        Get
            Return "primeiro"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Btn_Manager_Previous As String
        Get
            Return "anterior"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Btn_Manager_Next As String
        Get
            Return "proximo"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Btn_Manager_Last As String
        Get
            Return "ultimo"
        End Get
    End Property

    ''' <summary>
    ''' The rule values are lowercase words, and CO_Rule_Search shares its text with
    ''' CO_Btn_Manager_Search.
    ''' </summary>
    Public Shared ReadOnly Property CO_Rule_New As String
        Get
            Return "novo"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Rule_Cancel As String
        Get
            Return "cancelar"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Rule_Delete As String
        Get
            Return "excluir"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Rule_Save As String
        Get
            Return "salvar"
        End Get
    End Property

    ''' <summary>
    ''' Returns the same "localizar" as CO_Btn_Manager_Search, so a string alone cannot show which
    ''' of the two constants produced it.
    ''' </summary>
    Public Shared ReadOnly Property CO_Rule_Search As String
        Get
            Return "localizar"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Rule_Close As String
        Get
            Return "fechar"
        End Get
    End Property

    ''' <summary>
    ''' The navigation values start with a capital letter, unlike the lowercase button and rule
    ''' values, so a case-sensitive comparison never confuses them with those sets.
    ''' </summary>
    Public Shared ReadOnly Property CO_Navigate_First As String
        Get
            Return "First"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Navigate_Previous As String
        Get
            Return "Previous"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Navigate_Next As String
        Get
            Return "Next"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Navigate_Last As String
        Get
            Return "Last"
        End Get
    End Property

    ''' <summary>
    ''' "Geral" is grouped with the navigation values by its name only; it is not one of the four
    ''' direction strings.
    ''' </summary>
    Public Shared ReadOnly Property CO_Navigate_Broad As String
        Get
            Return "Geral"
        End Get
    End Property

    ''' <summary>
    ''' These equipment movement rules and the CO_Rule_Mov_Pnt_ rules further down return identical
    ''' strings ("Instalar", "Trocar", "Retirar"), so a value alone cannot show which group it came
    ''' from.
    ''' </summary>
    Public Shared ReadOnly Property CO_Rule_Mov_Eq_Install As String
        Get
            Return "Instalar"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Rule_Mov_Eq_Replace As String
        Get
            Return "Trocar"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Rule_Mov_Eq_Remove As String
        Get
            Return "Retirar"
        End Get
    End Property

    ''' <summary>
    ''' This pair returns "Ligar" and "Desligar"; like the other movement rules, the text starts
    ''' with a capital letter.
    ''' </summary>
    Public Shared ReadOnly Property CO_Rule_Mov_Un_Consumer_Turn_On As String
        Get
            Return "Ligar"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Rule_Mov_Un_Consumer_Turn_Off As String
        Get
            Return "Desligar"
        End Get
    End Property

    ''' <summary>
    ''' Same three literals as the equipment rules above, but defined separately, so changing one
    ''' group's text leaves the other unchanged.
    ''' </summary>
    Public Shared ReadOnly Property CO_Rule_Mov_Pnt_Install As String
        Get
            Return "Instalar"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Rule_Mov_Pnt_Replace As String
        Get
            Return "Trocar"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Rule_Mov_Pnt_Remove As String
        Get
            Return "Retirar"
        End Get
    End Property

    ''' <summary>
    ''' "New" and "Old" are the only GroupBox rule values, written in English and capitalized.
    ''' </summary>
    Public Shared ReadOnly Property CO_Rule_GroupBox_New As String
        Get
            Return "New"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Rule_GroupBox_Old As String
        Get
            Return "Old"
        End Get
    End Property

    ''' <summary>
    ''' "frmprincipal" is all lowercase; whether it matches a mixed-case form name depends on the
    ''' case rules of the comparison that uses it.
    ''' </summary>
    Public Shared ReadOnly Property CO_Form_Manager As String
        Get
            Return "frmprincipal"
        End Get
    End Property

    ''' <summary>
    ''' A prefix, not a full name. Concatenating it with a suffix yields names such as "Frm_Lista_"
    ''' &amp; "Equipe" = "Frm_Lista_Equipe".
    ''' </summary>
    Public Shared ReadOnly Property CO_Form_List_Prefix As String
        Get
            Return "Frm_Lista_"
        End Get
    End Property

    ''' <summary>
    ''' "Txt_Sg", "Txt_Id", "Btn_Localiza" and "Btn_Cadastro" have the shape of control names, so
    ''' they can be passed as the Field or Value_Name argument of the Find-based helpers at the top
    ''' of this class.
    ''' </summary>
    Public Shared ReadOnly Property CO_TextBox_Sg As String
        Get
            Return "Txt_Sg"
        End Get
    End Property

    Public Shared ReadOnly Property CO_TextBox_Id As String
        Get
            Return "Txt_Id"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Button_Search As String
        Get
            Return "Btn_Localiza"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Button_Registration As String
        Get
            Return "Btn_Cadastro"
        End Get
    End Property

    ''' <summary>
    ''' Both criterion values are lowercase column-style text. "id" is a prefix of "id_grupo", so
    ''' matching by prefix or substring instead of equality would hit both.
    ''' </summary>
    Public Shared ReadOnly Property CO_Criterion_Replace_Field_Id_Grupo As String
        Get
            Return "id_grupo"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Criterion_Replace_Field_Id As String
        Get
            Return "id"
        End Get
    End Property

    ''' <summary>
    ''' Four schema values share the "bd_" prefix, while CO_Schema_Warehouse returns
    ''' "material_almox" without it, so building or filtering schema names by that prefix leaves it
    ''' out.
    ''' </summary>
    Public Shared ReadOnly Property CO_Schema_Life As String
        Get
            Return "bd_vida"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Schema_Vehicle As String
        Get
            Return "bd_veiculos"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Schema_Patrimony As String
        Get
            Return "bd_patrimonio"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Schema_Meterage As String
        Get
            Return "bd_medicao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Schema_Warehouse As String
        Get
            Return "material_almox"
        End Get
    End Property

    ''' <summary>
    ''' The column literals that follow are lowercase with underscores. In most cases the text
    ''' equals the property name after CO_Column_; where the two differ, the returned text is what
    ''' takes effect.
    ''' </summary>
    Public Shared ReadOnly Property CO_Column_Id_Cnf_Layer As String
        Get
            Return "id_cnf_layer"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Subestacao As String
        Get
            Return "id_subestacao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Barramento As String
        Get
            Return "id_barramento"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Alimentador As String
        Get
            Return "id_alimentador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Un_Transformador As String
        Get
            Return "id_un_transformador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Fabricante As String
        Get
            Return "id_fabricante"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Tipo_Lampada As String
        Get
            Return "id_tipo_lampada"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Tipo_Local_Instalacao As String
        Get
            Return "id_tipo_loca_instalacao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Tipo_Classe As String
        Get
            Return "id_tipo_classe"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Tipo_Conjunto_Medicao As String
        Get
            Return "id_tipo_conjunto_medicao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Tipo_Eq_Medidor As String
        Get
            Return "id_tipo_eq_medidor"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Proprietario As String
        Get
            Return "id_proprietario"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Regiao As String
        Get
            Return "id_regiao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Seq_Fatd As String
        Get
            Return "id_seq_fatd"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Pat As String
        Get
            Return "id_pat"
        End Get
    End Property

    ''' <summary>
    ''' Returns "modelo_ordem_bd_vida", whose text does not follow its property name; it ends with
    ''' the same "bd_vida" that CO_Schema_Life returns.
    ''' </summary>
    Public Shared ReadOnly Property CO_Column_Pat_Modelo_Ordem As String
        Get
            Return "modelo_ordem_bd_vida"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Posicao As String
        Get
            Return "posicao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Ponto_Notavel As String
        Get
            Return "id_ponto_notavel"
        End Get
    End Property

    ''' <summary>
    ''' The numbered constants come in pairs: each id_ponto_notavel column with a suffix goes with
    ''' the posicao column of the same suffix, _1 with _1 and _2 with _2.
    ''' </summary>
    Public Shared ReadOnly Property CO_Column_Id_Ponto_Notavel_1 As String
        Get
            Return "id_ponto_notavel_1"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Posicao_1 As String
        Get
            Return "posicao_1"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Ponto_Notavel_2 As String
        Get
            Return "id_ponto_notavel_2"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Posicao_2 As String
        Get
            Return "posicao_2"
        End Get
    End Property

    ''' <summary>
    ''' The _F and _C properties are aliases. _F returns the same "id_ponto_notavel_1" and
    ''' "posicao_1" as the _1 pair, and _C the same "_2" texts as the _2 pair, so two names reach
    ''' each column.
    ''' </summary>
    Public Shared ReadOnly Property CO_Column_Id_Ponto_Notavel_F As String
        Get
            Return "id_ponto_notavel_1"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Posicao_F As String
        Get
            Return "posicao_1"
        End Get
    End Property

    ''' <summary>
    ''' Same text as CO_Column_Id_Ponto_Notavel_2; changing one does not update the other.
    ''' </summary>
    Public Shared ReadOnly Property CO_Column_Id_Ponto_Notavel_C As String
        Get
            Return "id_ponto_notavel_2"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Posicao_C As String
        Get
            Return "posicao_2"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Ramal_Ligacao As String
        Get
            Return "id_ramal_ligacao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Un_Seccionador As String
        Get
            Return "id_un_seccionador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Un_Regulador As String
        Get
            Return "id_un_regulador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Un_Compensador_Reativo As String
        Get
            Return "id_un_compensador_reativo"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Un_Consumidor As String
        Get
            Return "id_un_consumidor"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Segmento_Media_Tensao As String
        Get
            Return "id_segmento_media_tensao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Segmento_Baixa_Tensao As String
        Get
            Return "id_segmento_baixa_tensao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Segmento_Condutor As String
        Get
            Return "id_segmento_condutor"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Pn_Estruturas As String
        Get
            Return "id_pn_estruturas"
        End Get
    End Property

    ''' <summary>
    ''' This property and CO_Column_Id_Caracteristica further down both return "id_caracteristica",
    ''' so either name yields the same column text.
    ''' </summary>
    Public Shared ReadOnly Property CO_Column_Id_Caracterisitca As String
        Get
            Return "id_caracteristica"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Condutor_Geometria As String
        Get
            Return "id_condutor_geometria"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Condutor_Formacao As String
        Get
            Return "id_condutor_formacao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Eq_Medidor As String
        Get
            Return "id_eq_medidor"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Situacao_Conjunto_Medicao As String
        Get
            Return "id_situacao_conjunto_medicao"
        End Get
    End Property

    ''' <summary>
    ''' The id_situacao_ columns name one entity each. Some entities also have an id_posicao_ column
    ''' with the same entity suffix, such as eq_regulador and eq_seccionador.
    ''' </summary>
    Public Shared ReadOnly Property CO_Column_Id_Situacao_Segmento_Media_Tensao As String
        Get
            Return "id_situacao_segmento_media_tensao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Situacao_Segmento_Baixa_Tensao As String
        Get
            Return "id_situacao_segmento_baixa_tensao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Situacao_Eq_Medidor As String
        Get
            Return "id_situacao_eq_medidor"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Situacao_Eq_Regulador As String
        Get
            Return "id_situacao_eq_regulador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Posicao_Eq_Regulador As String
        Get
            Return "id_posicao_eq_regulador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Situacao_Eq_Compensador_Reativo As String
        Get
            Return "id_situacao_eq_compensador_reativo"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Posicao_Eq_Compensador_Reativo As String
        Get
            Return "id_posicao_eq_compensador_reativo"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Situacao_Eq_Transformador As String
        Get
            Return "id_situacao_eq_transformador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Situacao_Eq_Seccionador As String
        Get
            Return "id_situacao_eq_seccionador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Posicao_Eq_Seccionador As String
        Get
            Return "id_posicao_eq_seccionador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Posicao_Eq_Transformador As String
        Get
            Return "id_posicao_eq_transformador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Situacao_Ponto_Notavel As String
        Get
            Return "id_situacao_ponto_notavel"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Situacao_Ponto_Iluminacao As String
        Get
            Return "id_situacao_ponto_iluminacao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Situacao_Un_Consumidor As String
        Get
            Return "id_situacao_un_consumidor"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Posicao_Un_Consumidor As String
        Get
            Return "id_posicao_un_consumidor"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Situacao_Ramal_Ligacao As String
        Get
            Return "id_situacao_ramal_ligacao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Tipo_Ponto_Notavel As String
        Get
            Return "id_tipo_ponto_notavel"
        End Get
    End Property

    ''' <summary>
    ''' Same literal as CO_Column_Id_Caracterisitca above.
    ''' </summary>
    Public Shared ReadOnly Property CO_Column_Id_Caracteristica As String
        Get
            Return "id_caracteristica"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Estrutura_Tipo As String
        Get
            Return "id_estrutura_tipo"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Estrutura_Material As String
        Get
            Return "id_estrutura_material"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Tipo_Tensao_Secundaria As String
        Get
            Return "id_tipo_tensao_secundaria"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Tipo_Transformador As String
        Get
            Return "id_tipo_transformador"
        End Get
    End Property

    ''' <summary>
    ''' Starts with "vl_" instead of "id_"; it is the only column constant here with that prefix,
    ''' though it shares "tipo_tensao_secundaria" with the column just above.
    ''' </summary>
    Public Shared ReadOnly Property CO_Column_Vl_Tipo_Tensao_Secundaria As String
        Get
            Return "vl_tipo_tensao_secundaria"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Tipo_Fase_Conexao As String
        Get
            Return "id_tipo_fase_conexao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Tipo_Fases_Polos As String
        Get
            Return "id_tipo_fases_polos"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Tipo_Grupo_Tensao As String
        Get
            Return "id_tipo_grupo_tensao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Tipo_Padrao_Medicao As String
        Get
            Return "id_tipo_padrao_medicao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Tipo_Patrimonio As String
        Get
            Return "id_tipo_patrimonio"
        End Get
    End Property

    ''' <summary>
    ''' Three material columns: the base name plus variants with the "_fase" and "_neutro" suffixes.
    ''' </summary>
    Public Shared ReadOnly Property CO_Column_Id_Material_Almox As String
        Get
            Return "id_material_almox"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Material_Almox_Fase As String
        Get
            Return "id_material_almox_fase"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Material_Almox_Neutro As String
        Get
            Return "id_material_almox_neutro"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Situacao_Un_Seccionador As String
        Get
            Return "id_situacao_un_seccionador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Column_Id_Situacao_Un_Transformador As String
        Get
            Return "id_situacao_un_transformador"
        End Get
    End Property

    ''' <summary>
    ''' Table-name literals follow, lowercase with underscores.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Alimentador As String
        Get
            Return "alimentador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Area_Atuacao As String
        Get
            Return "area_atuacao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Barramento As String
        Get
            Return "barramento"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Caracteristica As String
        Get
            Return "caracteristica"
        End Get
    End Property

    ''' <summary>
    ''' Seven tables start with "clientes_". Only five of them start with "clientes_pendentes",
    ''' because "clientes_ramal_pendentes" and "clientes_medidores_pendentes" put their qualifier
    ''' before "pendentes".
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Clientes_Pendentes As String
        Get
            Return "clientes_pendentes"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Clientes_Pendentes_Ligacao As String
        Get
            Return "clientes_pendentes_ligacao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Clientes_Ramal_Pendentes As String
        Get
            Return "clientes_ramal_pendentes"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Clientes_Pendentes_Outros As String
        Get
            Return "clientes_pendentes_outros"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Clientes_Pendentes_Troca As String
        Get
            Return "clientes_pendentes_troca"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Clientes_Pendentes_Desativacao As String
        Get
            Return "clientes_pendentes_desativacao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Clientes_Medidores_Pendentes As String
        Get
            Return "clientes_medidores_pendentes"
        End Get
    End Property

    ''' <summary>
    ''' Four cnf_layer tables: the base name plus "_dsh", "_rules" and "_rules_det".
    ''' CO_Column_Id_Cnf_Layer ("id_cnf_layer") matches the base name by text.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Cnf_Layer As String
        Get
            Return "cnf_layer"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Cnf_Layer_Dsh As String
        Get
            Return "cnf_layer_dsh"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Cnf_Layer_Rules As String
        Get
            Return "cnf_layer_rules"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Cnf_Layer_Rules_Det As String
        Get
            Return "cnf_layer_rules_det"
        End Get
    End Property

    ''' <summary>
    ''' Five condutor_ tables. CO_Column_Id_Condutor_Geometria and CO_Column_Id_Condutor_Formacao
    ''' match two of them by text after "id_".
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Condutor_Bitola As String
        Get
            Return "condutor_bitola"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Condutor_Formacao As String
        Get
            Return "condutor_formacao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Condutor_Geometria As String
        Get
            Return "condutor_geometria"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Condutor_Isolacao As String
        Get
            Return "condutor_isolacao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Condutor_Material As String
        Get
            Return "condutor_material"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Configuracoes As String
        Get
            Return "configuracoes"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Conjunto_Eletrico As String
        Get
            Return "conjunto_eletrico"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Distribuidora As String
        Get
            Return "distribuidora"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Colaborador As String
        Get
            Return "colaborador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Empresa As String
        Get
            Return "empresa"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Empresa_Terceirizada As String
        Get
            Return "empresa_terceirizada"
        End Get
    End Property

    ''' <summary>
    ''' "usuo_mutuo" also appears in CO_Table_Ponto_Notavel_Usuo_Mutuo, so both tables share that
    ''' suffix.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Empresa_Usuo_Mutuo As String
        Get
            Return "empresa_usuo_mutuo"
        End Get
    End Property

    ''' <summary>
    ''' The eq_ tables come in pairs: a base name and the same name with "_dmv" appended, for
    ''' compensador_reativo, medidor, regulador, seccionador and transformador. eq_medidor also has
    ''' an "_pat" variant.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Eq_Compensador_Reativo As String
        Get
            Return "eq_compensador_reativo"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Eq_Compensador_Reativo_Dmv As String
        Get
            Return "eq_compensador_reativo_dmv"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Eq_Medidor As String
        Get
            Return "eq_medidor"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Eq_Medidor_Dmv As String
        Get
            Return "eq_medidor_dmv"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Eq_Medidor_Pat As String
        Get
            Return "eq_medidor_pat"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Eq_Regulador As String
        Get
            Return "eq_regulador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Eq_Regulador_Dmv As String
        Get
            Return "eq_regulador_dmv"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Eq_Seccionador As String
        Get
            Return "eq_seccionador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Eq_Seccionador_Dmv As String
        Get
            Return "eq_seccionador_dmv"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Eq_Transformador As String
        Get
            Return "eq_transformador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Eq_Transformador_Dmv As String
        Get
            Return "eq_transformador_dmv"
        End Get
    End Property

    ''' <summary>
    ''' "equipe" and "equipe_col" share a prefix, so a prefix match on "equipe" hits both.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Equipe As String
        Get
            Return "equipe"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Equipe_Col As String
        Get
            Return "equipe_col"
        End Get
    End Property

    ''' <summary>
    ''' Four estrutura_ tables. CO_Column_Id_Estrutura_Tipo and CO_Column_Id_Estrutura_Material
    ''' match two of them by text after "id_".
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Estrutura_Altura As String
        Get
            Return "estrutura_altura"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Estrutura_Esforco As String
        Get
            Return "estrutura_esforco"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Estrutura_Material As String
        Get
            Return "estrutura_material"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Estrutura_Tipo As String
        Get
            Return "estrutura_tipo"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Fabricante As String
        Get
            Return "fabricante"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Faixa_Tensao As String
        Get
            Return "faixa_tensao"
        End Get
    End Property

    ''' <summary>
    ''' The property name mixes case, but the returned text is all lowercase.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Grandeza_medida_Eq_Medidor As String
        Get
            Return "grandeza_medida_eq_medidor"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Interrupcao_Assimetrica As String
        Get
            Return "interrupcao_assimetrica"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Modulo_Corte_Eq_Medidor As String
        Get
            Return "modulo_corte_eq_medidor"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Modulo_Display_Eq_Medidor As String
        Get
            Return "modulo_display_eq_medidor"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Perdas_Trafo As String
        Get
            Return "perdas_trafo"
        End Get
    End Property

    ''' <summary>
    ''' Three tables use the singular "pn_estrutura_" and four the plural "pn_estruturas". The
    ''' singular prefix with its underscore does not match the plural names, which have "s" in that
    ''' position.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Pn_Estrutura_Material As String
        Get
            Return "pn_estrutura_material"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Pn_Estrutura_Protecao As String
        Get
            Return "pn_estrutura_protecao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Pn_Estrutura_Estais As String
        Get
            Return "pn_estrutura_estais"
        End Get
    End Property

    ''' <summary>
    ''' CO_Column_Id_Pn_Estruturas returns "id_pn_estruturas", which matches this plural table name
    ''' after "id_".
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Pn_Estruturas As String
        Get
            Return "pn_estruturas"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Pn_Estruturas_Cus As String
        Get
            Return "pn_estruturas_cus"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Pn_Estruturas_Mat As String
        Get
            Return "pn_estruturas_mat"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Pn_Estruturas_Mat_Car As String
        Get
            Return "pn_estruturas_mat_car"
        End Get
    End Property

    ''' <summary>
    ''' The pn_ grouping tables use "pn_grupo_", "pn_subgrupo_" and "pn_unidade_". "pn_grupo_" is
    ''' not a prefix of "pn_subgrupo_estruturas".
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Pn_Grupo_Estruturas As String
        Get
            Return "pn_grupo_estruturas"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Pn_Grupo_Material As String
        Get
            Return "pn_grupo_material"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Pn_Subgrupo_Estruturas As String
        Get
            Return "pn_subgrupo_estruturas"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Pn_Unidade_Material As String
        Get
            Return "pn_unidade_material"
        End Get
    End Property

    ''' <summary>
    ''' "poligonal" and "poligonal_coo" share a prefix, so a prefix match on the first also hits the
    ''' second.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Poligonal As String
        Get
            Return "poligonal"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Poligonal_Coo As String
        Get
            Return "poligonal_coo"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Ponto_Iluminacao As String
        Get
            Return "ponto_iluminacao"
        End Get
    End Property

    ''' <summary>
    ''' ponto_notavel is the base of seven more tables: "_dmv", "_laudo_dmv" and "_saida_dmv", plus
    ''' "_estruturas", "_protecoes", "_estais" and "_usuo_mutuo".
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Ponto_Notavel As String
        Get
            Return "ponto_notavel"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Ponto_Notavel_Dmv As String
        Get
            Return "ponto_notavel_dmv"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Ponto_Notavel_Laudo_Dmv As String
        Get
            Return "ponto_notavel_laudo_dmv"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Ponto_Notavel_Saida_Dmv As String
        Get
            Return "ponto_notavel_saida_dmv"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Ponto_Notavel_Estruturas As String
        Get
            Return "ponto_notavel_estruturas"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Ponto_Notavel_Protecoes As String
        Get
            Return "ponto_notavel_protecoes"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Ponto_Notavel_Estais As String
        Get
            Return "ponto_notavel_estais"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Ponto_Notavel_Usuo_Mutuo As String
        Get
            Return "ponto_notavel_usuo_mutuo"
        End Get
    End Property

    ''' <summary>
    ''' Seven posicao_ tables, each naming one entity. Several match the tail of an id_posicao_
    ''' column, such as "posicao_eq_regulador" and "id_posicao_eq_regulador".
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Posicao_Conjunto_Medicao As String
        Get
            Return "posicao_conjunto_medicao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Posicao_Eq_Compensador_Reativo As String
        Get
            Return "posicao_eq_compensador_reativo"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Posicao_Eq_Regulador As String
        Get
            Return "posicao_eq_regulador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Posicao_Eq_Seccionador As String
        Get
            Return "posicao_eq_seccionador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Posicao_Eq_Transformador As String
        Get
            Return "posicao_eq_transformador"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Posicao_Ponto_Iluminacao As String
        Get
            Return "posicao_ponto_iluminacao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Posicao_Un_Consumidor As String
        Get
            Return "posicao_un_consumidor"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Profissao As String
        Get
            Return "profissao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Proprietario As String
        Get
            Return "proprietario"
        End Get
    End Property

    ''' <summary>
    ''' ramal_ligacao is the base for the "_dmv", "_laudo_dmv" and "_saida_dmv" tables below, the
    ''' same three suffixes used with ponto_notavel.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Ramal_Ligacao As String
        Get
            Return "ramal_ligacao"
        End Get
    End Property

    ''' <summary>
    ''' "conjunto_medicao" and "conjunto_medicao_dmv" follow the same base-plus-"_dmv" pattern as
    ''' the eq_ tables.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Conjunto_Medicao As String
        Get
            Return "conjunto_medicao"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Conjunto_Medicao_Dmv As String
        Get
            Return "conjunto_medicao_dmv"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Ramal_Ligacao_Dmv As String
        Get
            Return "ramal_ligacao_dmv"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Table_Ramal_Ligacao_Laudo_Dmv As String
        Get
            Return "ramal_ligacao_laudo_dmv"
        End Get
    End Property

    ''' <summary>
    ''' The last constant; it completes the ramal_ligacao set, which mirrors ponto_notavel's "_dmv",
    ''' "_laudo_dmv" and "_saida_dmv" tables.
    ''' </summary>
    Public Shared ReadOnly Property CO_Table_Ramal_Ligacao_Saida_Dmv As String
        Get
            Return "ramal_ligacao_saida_dmv"
        End Get
    End Property

End Class
