''' <summary>
''' Builds text fragments of SQL expressions in either the Access or the Sql dialect: null
''' substitution, date and time formatting, date arithmetic, Boolean comparison and type casts. The
''' constructor sets the dialect in _dbtype, and each builder method reads it when called to choose
''' which text to join together. Field names, values and defaults go into the result exactly as
''' given, so callers must supply them already quoted or delimited as the target engine expects.
''' ToDateInterval feeds ParseDateInterval, which turns a standard DateInterval into the interval
''' keyword that DbDateAdd and DbDatePart place in their output.
''' </summary>
Public Class FieldParser
    ''' <summary>
    ''' Holds the dialect as an Integer, which the Dbtype property casts back to edbtype. The
    ''' builders compare it with the enum members each time they are called, so changing Dbtype
    ''' after construction changes all later output.
    ''' </summary>
    Private _dbtype As Integer
    Public Property Dbtype() As FieldParser.edbtype
        Get
            Return CType(_dbtype, edbtype)
        End Get
        Set(ByVal value As FieldParser.edbtype)
            _dbtype = value
        End Set
    End Property
    ''' <summary>
    ''' Selects the dialect. A value other than 1 or 2 matches neither branch in methods that test
    ''' both members, and those methods then return Nothing (or an empty string in DbDatePart).
    ''' Methods with a plain Else treat such a value as Sql.
    ''' </summary>
    Public Enum edbtype
        Access = 1
        Sql = 2
    End Enum

    Public Function IfFieldIsNull(ByVal Fieldname As String, ByVal TrueCond As String) As String
        Dim strSql As String = Nothing

        Try
            ' An empty or Nothing TrueCond becomes the SQL empty-string literal, because VB
            ' compares Nothing as equal to "". With Fieldname Name and the Sql dialect, the result
            ' is isnull(Name,''). Any other TrueCond is inserted verbatim, so a text default must
            ' arrive already quoted.
            If TrueCond = "" Then
                TrueCond = "''"
            End If
            ' The Access form tests the field with isnull inside iif and repeats the field as the
            ' false branch, for example iif(isnull(Name),'',Name).
            If Me._dbtype = edbtype.Access Then
                strSql = "iif(isnull(" & Fieldname & ")," & TrueCond & "," & Fieldname & ")"
            ElseIf Me._dbtype = edbtype.Sql Then
                strSql = "isnull(" & Fieldname & "," & TrueCond & ")"
            End If
            Return strSql
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The Integer default is joined in as its digits, so IfFieldIsNull("Qty", 0) gives
    ''' isnull(Qty,0) for Sql and iif(isnull(Qty),0,Qty) for Access. No empty-value substitution
    ''' happens in this overload.
    ''' </summary>
    Public Function IfFieldIsNull(ByVal Fieldname As String, ByVal TrueCond As Integer) As String
        Dim strSql As String = Nothing

        Try

            If Me._dbtype = edbtype.Access Then
                strSql = "iif(isnull(" & Fieldname & ")," & TrueCond & "," & Fieldname & ")"
            ElseIf Me._dbtype = edbtype.Sql Then
                strSql = "isnull(" & Fieldname & "," & TrueCond & ")"
            End If
            Return strSql
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The Boolean default is joined in through its string form, True or False, so the Access
    ''' result reads iif(isnull(Flag),True,Flag).
    ''' </summary>
    Public Function IfFieldIsNull(ByVal Fieldname As String, ByVal TrueCond As Boolean) As String
        Dim strSql As String = Nothing

        Try


            If Me._dbtype = edbtype.Access Then
                strSql = "iif(isnull(" & Fieldname & ")," & TrueCond & "," & Fieldname & ")"
            ElseIf Me._dbtype = edbtype.Sql Then
                strSql = "isnull(" & Fieldname & "," & TrueCond & ")"
            End If
            Return strSql
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Builds a formatting expression over a column. The result is Nothing when the dialect or
    ''' dateformat matches no case.
    ''' </summary>
    Public Function FormatDateField(ByVal Fieldname As String, ByVal dateformat As edateformat, ByVal seperator As String) As String
        Dim strSql As String = Nothing

        Try
            If Me._dbtype = edbtype.Access Then
                Select Case dateformat
                    Case edateformat.ddMMyy
                        ' Access builds a format pattern from the pieces, so ddMMyyyy with
                        ' separator / gives format(F,"dd/MM/yyyy"). The MMM cases place MMM in the
                        ' month position.
                        strSql = "format(" & Fieldname & ",""dd" & seperator & "MM" & seperator & "yy"")"
                    Case edateformat.ddMMyyyy
                        strSql = "format(" & Fieldname & ",""dd" & seperator & "MM" & seperator & "yyyy"")"
                    Case edateformat.yyMMdd
                        strSql = "format(" & Fieldname & ",""yy" & seperator & "MM" & seperator & "dd"")"

                    Case edateformat.yyyyMMdd
                        strSql = "format(" & Fieldname & ",""yyyy" & seperator & "MM" & seperator & "dd"")"

                    Case edateformat.ddMMMyy
                        strSql = "format(" & Fieldname & ",""dd" & seperator & "MMM" & seperator & "yy"")"

                    Case edateformat.ddMMMyyyy
                        strSql = "format(" & Fieldname & ",""dd" & seperator & "MMM" & seperator & "yyyy"")"

                End Select

            ElseIf Me._dbtype = edbtype.Sql Then
                Select Case dateformat
                    Case edateformat.ddMMyy
                        ' The Sql branch converts the column to varchar(20) with a numeric style
                        ' code, then replaces each space in that text with the separator.
                        ' Characters other than spaces in the styled output stay as they are.
                        strSql = "replace(convert(varchar(20)," & Fieldname & ",5),' ','" & seperator & "')"
                    Case edateformat.ddMMyyyy
                        strSql = "replace(convert(varchar(20)," & Fieldname & ",105),' ','" & seperator & "')"
                    Case edateformat.yyMMdd
                        strSql = "replace(convert(varchar(20)," & Fieldname & ",12),' ','" & seperator & "')"
                    Case edateformat.yyyyMMdd
                        strSql = "replace(convert(varchar(20)," & Fieldname & ",112),' ','" & seperator & "')"
                    Case edateformat.ddMMMyy
                        strSql = "replace(convert(varchar(20)," & Fieldname & ",106),' ','" & seperator & "')"
                    Case edateformat.ddMMMyyyy
                        strSql = "replace(convert(varchar(20)," & Fieldname & ",113),' ','" & seperator & "')"
                End Select

            End If

            Return strSql
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Uses the same patterns as FormatDateField, but takes a literal date passed as text instead
    ''' of a column name.
    ''' </summary>
    Public Function FormatDateValue(ByVal Value As String, ByVal dateformat As edateformat, ByVal seperator As String) As String
        Dim strSql As String = Nothing

        Try
            If Me._dbtype = edbtype.Access Then
                Select Case dateformat
                    Case edateformat.ddMMyy
                        ' Access wraps Value in # delimiters so it is read as a date literal
                        ' before format is applied. Value must therefore already be in a form
                        ' Access can parse as a date.
                        strSql = "FORMAT(#" & Value & "#,""dd" & seperator & "MM" & seperator & "yy"")"
                    Case edateformat.ddMMyyyy
                        strSql = "FORMAT(#" & Value & "#,""dd" & seperator & "MM" & seperator & "yyyy"")"
                    Case edateformat.yyMMdd
                        strSql = "FORMAT(#" & Value & "#,""yy" & seperator & "MM" & seperator & "dd"")"

                    Case edateformat.yyyyMMdd
                        strSql = "FORMAT(#" & Value & "#,""yyyy" & seperator & "MM" & seperator & "dd"")"

                    Case edateformat.ddMMMyy
                        strSql = "FORMAT(#" & Value & "#,""dd" & seperator & "MMM" & seperator & "yy"")"

                    Case edateformat.ddMMMyyyy
                        strSql = "FORMAT(#" & Value & "#,""dd" & seperator & "MMM" & seperator & "yyyy"")"

                End Select
            ElseIf Me._dbtype = edbtype.Sql Then
                Select Case dateformat
                    Case edateformat.ddMMyy
                        ' Sql quotes Value and converts it to datetime first, so the style code
                        ' acts on a date rather than on the raw string.
                        strSql = "replace(convert(varchar(20),convert(datetime,'" & Value & "'),5),' ','" & seperator & "')"
                    Case edateformat.ddMMyyyy
                        strSql = "replace(convert(varchar(20),convert(datetime,'" & Value & "'),105),' ','" & seperator & "')"
                    Case edateformat.yyMMdd
                        strSql = "replace(convert(varchar(20),convert(datetime,'" & Value & "'),12),' ','" & seperator & "')"
                    Case edateformat.yyyyMMdd
                        strSql = "replace(convert(varchar(20),convert(datetime,'" & Value & "'),112),' ','" & seperator & "')"
                    Case edateformat.ddMMMyy
                        strSql = "replace(convert(varchar(20),convert(datetime,'" & Value & "'),106),' ','" & seperator & "')"
                    Case edateformat.ddMMMyyyy
                        strSql = "replace(convert(varchar(20),convert(datetime,'" & Value & "'),113),' ','" & seperator & "')"
                End Select
            End If
            Return strSql
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Returns Nothing for a dialect or timeformat that has no matching case.
    ''' </summary>
    Public Function FormatTimeField(ByVal Fieldname As String, ByVal timeformat As eTimeFormat, ByVal seperator As String) As String
        Dim strSql As String = Nothing

        Try
            If Me._dbtype = edbtype.Access Then
                Select Case timeformat
                    Case eTimeFormat.hhmmss
                        ' Access writes the pattern text directly, and hhmm simply leaves out the
                        ' seconds part. For example, separator . gives format(F,"hh.mm").
                        strSql = "format(" & Fieldname & ",""hh" & seperator & "mm" & seperator & "ss"")"
                    Case eTimeFormat.hhmm
                        strSql = "format(" & Fieldname & ",""hh" & seperator & "mm" & """)"
                End Select
            ElseIf Me._dbtype = edbtype.Sql Then
                Select Case timeformat
                    Case eTimeFormat.hhmmss
                        ' Style 108 renders hh:mi:ss, and the replace turns each colon into the
                        ' separator.
                        strSql = "replace(convert(varchar(20)," & Fieldname & ",108),':','" & seperator & "')"
                    Case eTimeFormat.hhmm
                        ' The narrower varchar(5) keeps only the first five characters of the
                        ' style 108 text. So 14:05:09 becomes 14:05, and with separator . the
                        ' result is 14.05.
                        strSql = "replace(convert(varchar(5)," & Fieldname & ",108),':','" & seperator & "')"
                End Select
            End If
            Return strSql
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' value is inserted as given, so it may be a column name or an already delimited literal. For
    ''' example, DbDateAdd(DateInterval.Day, 7, "OrderDate") yields dateadd(day,7,OrderDate).
    ''' </summary>
    Public Function DbDateAdd(ByVal dateinterval As DateInterval, ByVal number As Double, ByVal value As String) As String

        Try
            If Me._dbtype = edbtype.Access Then
                ' The DateInterval member is matched by meaning, not by number, to the eDateInterval
                ' case that ParseDateInterval looks at.
                Return "Dateadd(" & ParseDateInterval(ToDateInterval(dateinterval)) & "," & number & "," & value & ")"
            Else
                ' Any dialect other than Access takes this branch. Its text differs from the
                ' Access text only in the case of dateadd.
                Return "dateadd(" & ParseDateInterval(ToDateInterval(dateinterval)) & "," & number & "," & value & ")"
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function DbDatePart(ByVal dateinterval As DateInterval, ByVal value As String) As String
        ' strSql starts as an empty string, so a dialect that is neither Access nor Sql returns ""
        ' here rather than Nothing.
        Dim strSql As String = ""
        Try
            If Me._dbtype = edbtype.Access Then
                ' For example, DbDatePart(DateInterval.Month, "OrderDate") gives
                ' DatePart(month,OrderDate) for Access and datepart(month,OrderDate) for Sql.
                strSql = "DatePart(" & ParseDateInterval(ToDateInterval(dateinterval)) & "," & value & ")"
            ElseIf Me._dbtype = edbtype.Sql Then
                strSql = "datepart(" & ParseDateInterval(ToDateInterval(dateinterval)) & "," & value & ")"
            End If
            Return strSql
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The standard DateInterval member of the same meaning as an eDateInterval member; any other
    ''' member gives 0, which no eDateInterval case matches.
    ''' </summary>
    Private Shared Function ToDateInterval(ByVal dateinterval As DateInterval) As eDateInterval
        Select Case dateinterval
            Case DateInterval.Year
                Return eDateInterval.year
            Case DateInterval.Month
                Return eDateInterval.month
            Case DateInterval.Day
                Return eDateInterval.day
            Case DateInterval.WeekOfYear
                Return eDateInterval.week
            Case DateInterval.Hour
                Return eDateInterval.hour
            Case DateInterval.Minute
                Return eDateInterval.minute
            Case DateInterval.Second
                Return eDateInterval.seconds
        End Select
        Return 0
    End Function
    ''' <summary>
    ''' Turns an eDateInterval into the bare interval word that dateadd and datepart take, unquoted,
    ''' as their first argument. Only day, month and year have cases. Any other member returns the
    ''' empty string that strSql starts with.
    ''' </summary>
    Public Function ParseDateInterval(ByVal dateinterval As eDateInterval) As String
        Dim strSql As String = ""
        Try


            Select Case dateinterval
                Case eDateInterval.day
                    strSql = "day"
                Case eDateInterval.month
                    strSql = "month"
                Case eDateInterval.year
                    strSql = "year"
            End Select
            Return strSql
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function GetServerDate() As String

        If Me._dbtype = edbtype.Access Then
        ElseIf Me._dbtype = edbtype.Sql Then
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a comparison of a Boolean column against a constant, and the constant is spelled
    ''' differently in each dialect.
    ''' </summary>
    Public Function FieldIsBoolean(ByVal Fieldname As String, ByVal Condition As Boolean, ByVal comparisionoperator As eComparisionOperator) As String
        Try
            If Me._dbtype = edbtype.Access Then
                If comparisionoperator = eComparisionOperator.Equals Then
                    ' Access compares against the Boolean's string form, so
                    ' FieldIsBoolean("Active", True, Equals) gives Active=True.
                    Return Fieldname & "=" & Condition

                Else
                    Return Fieldname & "<>" & Condition
                End If

            Else
                ' Sql compares against 0 or 1 instead. So ("Active", True, NotEquals) gives
                ' Active<>1, and ("Active", False, Equals) gives Active=0.
                If comparisionoperator = eComparisionOperator.Equals Then
                    If Condition = False Then
                        Return Fieldname & "=" & 0
                    Else
                        Return Fieldname & "=" & 1
                    End If
                Else
                    If Condition = False Then
                        Return Fieldname & "<>" & 0
                    Else
                        Return Fieldname & "<>" & 1
                    End If
                End If

            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' convertsize is used only in the Sql cast, so ("Code", 10) gives cast(Code as varchar(10)).
    ''' Access's cstr takes no length and ignores it.
    ''' </summary>
    Public Function ConvertToString(ByVal Fieldname As String, ByVal convertsize As Long) As String
        Try
            If Me._dbtype = edbtype.Access Then
                Return "cstr(" & Fieldname & ")"
            Else
                Return "cast(" & Fieldname & " as varchar(" & CStr(convertsize) & "))"
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function ConvertToInteger(ByVal Fieldname As String) As String
        Try
            If Me._dbtype = edbtype.Access Then
                Return "cInt(" & Fieldname & ")"
            Else
                Return "cast(" & Fieldname & " as int)"
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' fldPrecision and fldScale apply only to the Sql cast, so ("Price", 10, 2) gives cast(Price
    ''' as decimal(10,2)). Access converts with cdbl and ignores both.
    ''' </summary>
    Public Function ConvertToNumber(ByVal Fieldname As String, ByVal fldPrecision As Integer, ByVal fldScale As Integer) As String
        Try
            If Me._dbtype = edbtype.Access Then
                Return "cdbl(" & Fieldname & ")"
            Else
                Return "cast(" & Fieldname & " as decimal(" & fldPrecision & "," & fldScale & "))"
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Emits datediff with the interval first and the two dates in the order given. An interval
    ''' outside the seven members returns Nothing.
    ''' </summary>
    Public Function datediffformat(ByVal interval As eDateInterval, ByVal dateField1 As String, ByVal dateField2 As String) As String
        Dim strSql As String = Nothing
        Try
            If Me._dbtype = edbtype.Access Then
                Select Case interval
                    Case eDateInterval.year
                        ' Access takes the interval as a quoted string, so day with fields A and B
                        ' gives datediff("d",A,B).
                        strSql = "datediff(""yy""" & "," & dateField1 & "," & dateField2 & ")"
                    Case eDateInterval.month
                        strSql = "datediff(""m""" & "," & dateField1 & "," & dateField2 & ")"
                    Case eDateInterval.week
                        strSql = "datediff(""ww""" & "," & dateField1 & "," & dateField2 & ")"
                    Case eDateInterval.day
                        strSql = "datediff(""d""" & "," & dateField1 & "," & dateField2 & ")"
                    Case eDateInterval.hour
                        strSql = "datediff(""h""" & "," & dateField1 & "," & dateField2 & ")"
                    Case eDateInterval.minute
                        strSql = "datediff(""n""" & "," & dateField1 & "," & dateField2 & ")"
                    Case eDateInterval.seconds
                        strSql = "datediff(""s""" & "," & dateField1 & "," & dateField2 & ")"


                End Select
            Else
                Select Case interval
                    Case eDateInterval.year
                        ' Sql takes the interval as a bare keyword. Minute uses mi here, where the
                        ' Access branch uses n.
                        strSql = "datediff(yy" & "," & dateField1 & "," & dateField2 & ")"
                    Case eDateInterval.month
                        strSql = "datediff(m" & "," & dateField1 & "," & dateField2 & ")"
                    Case eDateInterval.week
                        strSql = "datediff(ww" & "," & dateField1 & "," & dateField2 & ")"
                    Case eDateInterval.day
                        strSql = "datediff(d" & "," & dateField1 & "," & dateField2 & ")"
                    Case eDateInterval.hour
                        strSql = "datediff(h" & "," & dateField1 & "," & dateField2 & ")"
                    Case eDateInterval.minute
                        strSql = "datediff(mi" & "," & dateField1 & "," & dateField2 & ")"
                    Case eDateInterval.seconds
                        strSql = "datediff(s" & "," & dateField1 & "," & dateField2 & ")"
                End Select
            End If
            Return strSql
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' datediffformat has cases for all seven members, while ParseDateInterval names only day,
    ''' month and year.
    ''' </summary>
    Enum eDateInterval
        year = 1
        month = 2
        day = 3
        week = 4
        hour = 5
        minute = 6
        seconds = 7
    End Enum
    ''' <summary>
    ''' FieldIsBoolean tests only for Equals, so NotEquals and any other value take the &lt;&gt;
    ''' path.
    ''' </summary>
    Enum eComparisionOperator
        Equals = 1
        NotEquals = 2
    End Enum
    Enum eTimeFormat
        hhmmss = 1
        hhmm = 2
    End Enum
    ''' <summary>
    ''' Member names give the order of day, month and year parts, but not the separator, which each
    ''' formatting call supplies.
    ''' </summary>
    Enum edateformat
        ddMMyyyy = 1
        ddMMyy = 2
        yyyyMMdd = 3
        yyMMdd = 4
        ddMMMyy = 5
        ddMMMyyyy = 6
    End Enum

    ''' <summary>
    ''' The only constructor requires the dialect, so every instance starts with one. The Dbtype
    ''' property can replace it later.
    ''' </summary>
    Public Sub New(ByVal dbtype As FieldParser.edbtype)
        _dbtype = dbtype
    End Sub
End Class
