Imports System.Globalization

''' <summary>
''' Shared state of the signed-in session (integration schema names, user, GPS settings) and the
''' helpers that turn values into MySQL text.
''' </summary>
Partial Public Class Clas_Main

    ''' <summary>Title of the system's message boxes.</summary>
    Public Shared Default_MessageBox_System As String = "Falcon"

    ''' <summary>Prefix shared by the main schemas; search settings of such schemas are kept under the prefix.</summary>
    Public Shared Tables_Prefix As String = "falcon"

    ''' <summary>Names of the schemas and tables of the linked systems, loaded by Clas_Config from the settings table.</summary>
    Public Class Integracao
        Public Shared BD_Falcon As String = ""
        Public Shared BD_Imob As String = ""
        Public Shared BD_FatD As String = ""
        Public Shared BD_Vida As String = ""
        Public Shared BD_Bdgd As String = ""
        Public Shared BD_Almox As String = ""
        Public Shared BD_Folha As String = ""
        Public Shared BD_Fiscal As String = ""
        Public Shared BD_Nf_Nss As String = ""
        Public Shared BD_Contab As String = ""
        Public Shared BD_FatWin As String = ""
        Public Shared BD_Socios As String = ""
        Public Shared BD_Compras As String = ""
        Public Shared BD_Medicao As String = ""
        Public Shared BD_Dda_Nss As String = ""
        Public Shared BD_Cep_Nss As String = ""
        Public Shared BD_Cbo_Nss As String = ""
        Public Shared BD_Veiculos As String = ""
        Public Shared BD_Cnae_Nss As String = ""
        Public Shared BD_Orcamento As String = ""
        Public Shared BD_Mcpse_Nss As String = ""
        Public Shared BD_Audit_Nss As String = ""
        Public Shared BD_Fornecedor As String = ""
        Public Shared BD_LinkCenter As String = ""
        Public Shared BD_FatGeracao As String = ""
        Public Shared BD_Financeiro As String = ""
        Public Shared BD_PlanoContas As String = ""
        Public Shared BD_Faturamento As String = ""
        Public Shared BD_FatTransmissao As String = ""
        Public Shared BD_ArquivamentoEletronico As String = ""
        Public Shared TB_Imob As String = ""
        Public Shared TB_Veiculo As String = ""
        Public Shared TB_Imob_Col_Id As String = ""
        Public Shared TB_Imob_Col_TUC As String = ""
        Public Shared TB_Material_Almox As String = ""
        Public Shared TB_Imob_Col_Descricao As String = ""
        Public Shared TB_Imob_Criterio_Bem_Ativo As String = ""
    End Class

    ''' <summary>The signed-in user; the host program sets it at sign-in.</summary>
    Public Class Clas_Usuario
        Public Id As Long
        Public Name As String = ""
        Public Identify As String = ""
        Public Acess_Type As String = ""
        Public Menu_Profile As Long
        Public Rule As Boolean
        Public Rule_New As Boolean
        Public Rule_Save As Boolean
        Public Rule_Delete As Boolean
        Public Rule_Search As Boolean
        Public Rule_Default As Boolean
        Public Rule_Include As Boolean
        Public Rule_Remove As Boolean
        Public Rule_Replace As Boolean
    End Class

    Public Shared Usuario As New Clas_Usuario

    ''' <summary>GPS settings: the precision (in metres) of lengths and the EPSG code of the map.</summary>
    Public Class Clas_Gps
        Public Precision As Double
        Public Epsg As Integer
    End Class

    Public Shared Gps As New Clas_Gps

    ''' <summary>Text escaped for use inside '...': backslashes and quotes doubled. Nothing and DBNull give "".</summary>
    Public Shared Function Set_String_MySql(ByVal Value As Object, Optional ByVal Trim_Value As Boolean = False) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
        Return CStr(Value).Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>A complete SQL literal: NULL when the id is zero or less, else the quoted escaped text.</summary>
    Public Shared Function Set_String_MySql_Id(ByVal Id As Object, ByVal Value As Object, Optional ByVal Trim_Value As Boolean = False) As String
        Dim Number As Double = 0
        If Id IsNot Nothing AndAlso Not IsDBNull(Id) AndAlso IsNumeric(Id) Then Number = CDbl(Id)
        If Number <= 0 Then Return "NULL"
        Return "'" & Set_String_MySql(Value, Trim_Value) & "'"
    End Function

    ''' <summary>A date as MySQL text, yyyy-MM-dd HH:mm:ss with the time or yyyy-MM-dd without; no quotes.</summary>
    Public Shared Function Set_Date_MySql(ByVal Value As Object, Optional ByVal With_Time As Boolean = False) As String
        Dim D As Date = CDate(If(Value Is Nothing OrElse IsDBNull(Value), Date.MinValue, Value))
        Return D.ToString(If(With_Time, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd"), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A number as invariant text with '.' as decimal separator.</summary>
    Public Shared Function Set_Double_MySql(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) OrElse CStr(Value).Trim = "" Then Return "0"
        Return CDbl(Value).ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The field of the first row of "schema.table" matching the criterion, else the default.</summary>
    Public Shared Function GetValorCampoTabela(ByVal Field As String, ByVal Schema_Table As String, ByVal Criterion As String, Optional ByVal Default_Value As Object = "", Optional ByVal Show_Message As Boolean = False) As Object
        Dim Pos As Integer = Schema_Table.IndexOf("."c)
        If Pos < 0 Then Return Mod_Hand.Get_Value_Field_Table(Field, Schema_Table, Criterion, Default_Value, "", Show_Message)
        Return Mod_Hand.Get_Value_Field_Table(Field, Schema_Table.Substring(Pos + 1), Criterion, Default_Value, Schema_Table.Substring(0, Pos), Show_Message)
    End Function

    ''' <summary>Whether "schema.table" has a row matching the criterion.</summary>
    Public Shared Function VerificaRegistroTabela(ByVal Field As String, ByVal Schema_Table As String, ByVal Criterion As String) As Boolean
        Dim Pos As Integer = Schema_Table.IndexOf("."c)
        If Pos < 0 Then Return Mod_Hand.Valid_Registry_Table(Field, Schema_Table, Criterion, "")
        Return Mod_Hand.Valid_Registry_Table(Field, Schema_Table.Substring(Pos + 1), Criterion, Schema_Table.Substring(0, Pos))
    End Function

    ''' <summary>
    ''' Scrambles a name for storage: each letter and digit is rotated by half its range, so the
    ''' same call turns the stored text back into the name.
    ''' </summary>
    Public Shared Function Crypt(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Dim Chars() As Char = Value.ToCharArray()
        For i As Integer = 0 To Chars.Length - 1
            Dim C As Char = Chars(i)
            If C >= "a"c AndAlso C <= "z"c Then
                Chars(i) = ChrW((AscW(C) - AscW("a"c) + 13) Mod 26 + AscW("a"c))
            ElseIf C >= "A"c AndAlso C <= "Z"c Then
                Chars(i) = ChrW((AscW(C) - AscW("A"c) + 13) Mod 26 + AscW("A"c))
            ElseIf C >= "0"c AndAlso C <= "9"c Then
                Chars(i) = ChrW((AscW(C) - AscW("0"c) + 5) Mod 10 + AscW("0"c))
            End If
        Next
        Return New String(Chars)
    End Function

    ''' <summary>The comment of a table in the catalogue, "" when it has none.</summary>
    Public Shared Function Get_Table_Comment(ByVal Table_Name As String, Optional ByVal Schema_Name As String = "") As String
        Return CStr(Mod_Hand.Get_Value_Field_Table("TABLE_COMMENT", Clas_MySQL.MySql_Schema_Tables,
                    "`TABLE_SCHEMA` = '" & Set_String_MySql(Mod_Hand.Schema_Or_Connected(Schema_Name)) & "' AND `TABLE_NAME` = '" & Set_String_MySql(Table_Name.Replace("`", "")) & "'",
                    "", Clas_MySQL.MySql_Information_Schema))
    End Function

End Class
