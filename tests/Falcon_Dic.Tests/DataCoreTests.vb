''' <summary>The data core every job rests on: queries, lookups, literals, settings and errors.</summary>
Public Class DataCoreTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this constructor runs before every test and
    ''' resets the table to three rows: id 2 with a NULL `Nome` and id 3 with a NULL `valor`.
    ''' </summary>
    Public Sub New()
        Db.Open()
        Db.Exec("CREATE TABLE IF NOT EXISTS `falcon`.`t_core` (`id` INT PRIMARY KEY, `Nome` VARCHAR(40) NULL, `valor` DOUBLE NULL)")
        ' Deleting instead of dropping keeps the table but clears rows earlier tests left behind,
        ' such as id 10 from the duplicate-key test or the 9.25 written by the update test.
        Db.Exec("DELETE FROM `falcon`.`t_core`")
        Db.Exec("INSERT INTO `falcon`.`t_core` VALUES (1, 'um', 1.5), (2, NULL, 2.5), (3, 'tres', NULL)")
    End Sub

    <Fact>
    Public Sub Query_Consult_Reads_Rows_In_Order_With_Null_As_DBNull_And_Names_In_Any_Case()
        Dim Rs As New ADODB.Recordset
        ' The rows come in descending id order, so the loop below should collect 3, 2, 1.
        Assert.True(Clas_MySQL.Query_Consult("SELECT * FROM `falcon`.`t_core` ORDER BY `id` DESC", Rs, True, True))
        Assert.Equal(ADODB.ObjectStateEnum.adStateOpen, Rs.State)
        Assert.Equal(3, Rs.RecordCount)
        Dim Ids As New List(Of Integer)
        Do While Not Rs.EOF
            ' Rs!ID and Fields("NOME") use different letter case from the columns `id` and `Nome`,
            ' which checks that field lookup ignores case.
            Ids.Add(CInt(Rs!ID.Value))
            If CInt(Rs.Fields("id").Value) = 2 Then Assert.True(IsDBNull(Rs.Fields("NOME").Value))
            Rs.MoveNext()
        Loop
        Assert.Equal(New Integer() {3, 2, 1}, Ids.ToArray())
        ' After the loop Rs sits at EOF. MoveLast goes back to the last row of the descending
        ' order, id 1, and field index 1 is `Nome`, which holds "um".
        Rs.MoveLast()
        Assert.Equal("um", CStr(Rs.Fields(1).Value))
    End Sub

    <Fact>
    Public Sub Query_Consult_Of_Bad_Sql_Returns_False()
        Dim Rs As New ADODB.Recordset
        ' A missing table makes Query_Consult return False instead of raising.
        Assert.False(Clas_MySQL.Query_Consult("SELECT * FROM `falcon`.`no_such_table`", Rs, True, True))
    End Sub

    <Fact>
    Public Sub Get_Value_Field_Table_Gives_Value_Or_Default_In_Every_Name_Form()
        ' Each call names the same table a different way: backticked, bare, or with only an
        ' opening backtick ("`t_core"). The schema is also given backticked, bare, or empty.
        Assert.Equal("tres", CStr(Mod_Hand.Get_Value_Field_Table("`Nome`", "`t_core`", "`id` = 3", "", "`falcon`", False, False)))
        Assert.Equal("tres", CStr(Mod_Hand.Get_Value_Field_Table("Nome", "`t_core", "`id` = 3", "", "", False, False)))
        ' An aggregate works as the field and an empty criterion is accepted. MAX over 1.5, 2.5
        ' and NULL gives 2.5.
        Assert.Equal(2.5, CDbl(Mod_Hand.Get_Value_Field_Table("MAX(`valor`)", "t_core", "", 0, "falcon")))
        ' With no row for id 99 the default "nada" comes back. The next line shows that a row
        ' whose field is NULL also gives back its default.
        Assert.Equal("nada", Mod_Hand.Get_Value_Field_Table("`Nome`", "t_core", "`id` = 99", "nada", "falcon"))
        Assert.Equal("nulo", Mod_Hand.Get_Value_Field_Table("`Nome`", "t_core", "`id` = 2", "nulo", "falcon"))
        Assert.Equal("um", CStr(Clas_Main.GetValorCampoTabela("`Nome`", "falcon.t_core", "`id` = 1", "", False)))
    End Sub

    <Fact>
    Public Sub Set_String_MySql_Id_Gives_Null_For_No_Id_And_Escapes_Quotes()
        ' An id of zero or below yields the bare SQL literal NULL, whatever the text.
        Assert.Equal("NULL", Clas_Main.Set_String_MySql_Id(0, "x", False))
        Assert.Equal("NULL", Clas_Main.Set_String_MySql_Id(-3, "x", True))
        ' The quote is doubled and the backslash is doubled before the text is wrapped in quotes:
        ' O'Br\x becomes 'O''Br\\x'.
        Assert.Equal("'O''Br\\x'", Clas_Main.Set_String_MySql_Id(5, "O'Br\x", False))
        ' For text holding a quote, the boolean argument does not change the result.
        Assert.Equal(Clas_Main.Set_String_MySql("a'b", True), Clas_Main.Set_String_MySql("a'b", False))
        Assert.Equal("", Clas_Main.Set_String_MySql(DBNull.Value, False))
        ' The literal is written through a real UPDATE and read back, so the escaping must match
        ' what the server unescapes, accents included.
        Db.Exec("UPDATE `falcon`.`t_core` SET `Nome` = " & Clas_Main.Set_String_MySql_Id(1, "d'Ávila \ ok", False) & " WHERE `id` = 1")
        Assert.Equal("d'Ávila \ ok", CStr(Db.Scalar("SELECT `Nome` FROM `falcon`.`t_core` WHERE `id` = 1")))
    End Sub

    <Fact>
    Public Sub Get_Config_Gives_Value_Or_Default()
        ' The key gps.precisao is expected to be stored as 2.5 on the test server. A missing key
        ' gives back the default in its own type, here the Integer 3.
        Assert.Equal("2.5", CStr(Clas_MySQL.Get_Config("gps.precisao", 3, "falcon", "")))
        Assert.Equal(3, Clas_MySQL.Get_Config("chave.que.falta", 3, "falcon", ""))
        ' The empty default still comes back when the schema is empty.
        Assert.Equal("", Clas_MySQL.Get_Config("chave.que.falta", "", "", ""))
    End Sub

    <Fact>
    Public Sub Failing_Execute_Is_Reported_Through_Errors()
        ' The first insert of id 10 succeeds, so the second breaks the primary key.
        Db.Exec("INSERT INTO `falcon`.`t_core` (`id`) VALUES (10)")
        Dim Raised As Boolean = False
        Try
            Db.Exec("INSERT INTO `falcon`.`t_core` (`id`) VALUES (10)")
        Catch ex As Exception
            Raised = True
        End Try
        Assert.True(Raised)
        With Clas_MySQL.Adodb_Connection
            Assert.True(.Errors.Count > 0)
            ' NativeError 1062 is MySQL's duplicate-entry code. It is read from the last error in
            ' the collection, while the description check reads the first.
            Assert.Equal(1062, .Errors(.Errors.Count - 1).NativeError)
            Assert.Contains("Duplicate", .Errors.Item(0).Description)
        End With
        ' A later successful statement leaves the connection's Errors collection empty, so old
        ' errors do not linger.
        Db.Exec("SELECT 1")
        Assert.Equal(0, Clas_MySQL.Adodb_Connection.Errors.Count)
    End Sub

    <Fact>
    Public Sub Recordset_Update_Writes_A_Changed_Field_Back()
        Dim Rs As New ADODB.Recordset
        Assert.True(Clas_MySQL.Query_Consult("SELECT * FROM `falcon`.`t_core` WHERE `id` = 3", Rs, True, True))
        ' The field is changed and Update is called on the recordset; a separate query through
        ' Db.Scalar must then see the new value on the server.
        Rs.Fields("valor").Value = 9.25
        Rs.Update()
        Assert.Equal(9.25, CDbl(Db.Scalar("SELECT `valor` FROM `falcon`.`t_core` WHERE `id` = 3")))
    End Sub

End Class
