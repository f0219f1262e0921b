''' <summary>
''' The VB SQL helper in both dialects.
''' </summary>
Public Class FieldParserTests
    ''' <summary>
    ''' Each assertion gets a parser for one dialect, and the expected SQL text depends only on that
    ''' dialect.
    ''' </summary>
    Private Shared Function Parser(ByVal dbtype As FieldParser.edbtype) As FieldParser
        Return New FieldParser(dbtype)
    End Function

    <Fact>
    Public Sub EachHelperWritesTheDialectsText()
        Dim access As FieldParser = Parser(FieldParser.edbtype.Access)
        Dim sql As FieldParser = Parser(FieldParser.edbtype.Sql)
        ' Access wraps the field in iif(isnull()), while Sql uses the two-argument isnull; the
        ' default is written by its type, so "" becomes '' and 0 stays 0.
        Assert.Equal("iif(isnull(f),'',f)", access.IfFieldIsNull("f", ""))
        Assert.Equal("isnull(f,'')", sql.IfFieldIsNull("f", ""))
        Assert.Equal("isnull(f,0)", sql.IfFieldIsNull("f", 0))
        ' Access formats the date with a format string, while Sql builds the text with convert and
        ' then replace using the given separator.
        Assert.Equal("format(f,""dd/MM/yyyy"")", access.FormatDateField("f", FieldParser.edateformat.ddMMyyyy, "/"))
        Assert.Equal("replace(convert(varchar(20),f,105),' ','/')", sql.FormatDateField("f", FieldParser.edateformat.ddMMyyyy, "/"))
        ' Booleans differ by dialect: Access compares with True, and Sql compares with 0 using the
        ' given operator.
        Assert.Equal("f=True", access.FieldIsBoolean("f", True, FieldParser.eComparisionOperator.Equals))
        Assert.Equal("f<>0", sql.FieldIsBoolean("f", False, FieldParser.eComparisionOperator.NotEquals))
        Assert.Equal("cstr(f)", access.ConvertToString("f", 10))
        Assert.Equal("cast(f as varchar(10))", sql.ConvertToString("f", 10))
        ' The minute interval is "n" in quotes for Access and mi for Sql.
        Assert.Equal("datediff(""n"",a,b)", access.datediffformat(FieldParser.eDateInterval.minute, "a", "b"))
        Assert.Equal("datediff(mi,a,b)", sql.datediffformat(FieldParser.eDateInterval.minute, "a", "b"))
        ' Case differs by dialect, lower for Sql and capitalised for Access, and the tests pin the
        ' exact text.
        Assert.Equal("dateadd(year,1,f)", sql.DbDateAdd(DateInterval.Year, 1, "f"))
        Assert.Equal("Dateadd(day,2,f)", access.DbDateAdd(DateInterval.Day, 2, "f"))
        Assert.Equal("datepart(month,f)", sql.DbDatePart(DateInterval.Month, "f"))
        Assert.Equal("DatePart(day,f)", access.DbDatePart(DateInterval.Day, "f"))
    End Sub

    <Fact>
    Public Sub AnotherDbtypeGivesNothing()
        ' The value 3 is cast in, so it is neither Access nor Sql; the helpers return Nothing
        ' instead of throwing.
        Dim other As FieldParser = Parser(CType(3, FieldParser.edbtype))
        Assert.Null(other.IfFieldIsNull("f", ""))
        Assert.Null(other.FormatDateField("f", FieldParser.edateformat.ddMMyyyy, "/"))
    End Sub
End Class
