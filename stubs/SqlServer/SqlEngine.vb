' Stand-in for SQL Server (not the real product): runs T-SQL batches on SQLite files, one file
' per database (<datadir>/<name>.db), after a small T-SQL -> SQLite translation of the few forms the
' program sends: SELECT TOP n, 'text'+column, GetDate(), RIGHT(s, n), N'text'.

''' <summary>Column types sent back to the client.</summary>
Public Enum enmColType
    Int
    BigInt
    Bit
    Float
    DateTime
    NVarChar
    NVarCharMax
    VarBinary
End Enum

''' <summary>One outcome of a statement: a result set, a row count, a database switch or an error.</summary>
Public Class clsResult
    Public strNames As String()
    Public intTypes As enmColType()
    Public objRows As List(Of Object())
    Public lngAffected As Long = -1
    Public strNewDatabase As String
    Public strOldDatabase As String
    Public intErrorNumber As Integer
    Public strError As String
End Class

Public Class clsEngine
    Private Const DATE_FORMAT As String = "yyyy-MM-dd HH:mm:ss.fff"
    Private Shared ReadOnly SPLIT_WORDS As String() = {"INSERT", "UPDATE", "DELETE", "CREATE", "DROP", "ALTER", "USE"}
    Private ReadOnly mstrDataDir As String
    Private ReadOnly mobjLock As New Object
    Private ReadOnly mdicDatabases As New Dictionary(Of String, SqliteConnection)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Deletes the old database files of strDataDir.</summary>
    Public Sub New(ByVal strDataDir As String)
        mstrDataDir = strDataDir
        Directory.CreateDirectory(strDataDir)
        For Each strFile As String In Directory.GetFiles(strDataDir, "*.db*")
            File.Delete(strFile)
        Next
    End Sub

    Public Function DatabaseExists(ByVal strName As String) As Boolean
        SyncLock mobjLock
            Return mdicDatabases.ContainsKey(strName)
        End SyncLock
    End Function

    ''' <summary>Runs a script file: batches split by GO lines, errors thrown with the batch's line.</summary>
    Public Sub RunScript(ByVal strPath As String)
        Dim strDatabase As String = "master"
        Dim sbdBatch As New StringBuilder
        Dim intLine As Integer = 0, intBatchLine As Integer = 1
        For Each strLine As String In File.ReadAllLines(strPath).Concat({"GO"})
            intLine += 1
            If Not String.Equals(strLine.Trim, "GO", StringComparison.OrdinalIgnoreCase) Then
                sbdBatch.AppendLine(strLine)
                Continue For
            End If
            For Each objResult As clsResult In Execute(strDatabase, sbdBatch.ToString, Nothing, True)
                If objResult.strError IsNot Nothing Then
                    Throw New Exception(Path.GetFileName(strPath) & " (batch at line " & intBatchLine & "): " & objResult.strError)
                End If
            Next
            sbdBatch.Clear()
            intBatchLine = intLine + 1
        Next
    End Sub

    ''' <summary>
    ''' Runs one batch statement by statement in database strDatabase (changed by USE). Stops at the
    ''' first error, which is the last result. blnCreate lets USE create a database.
    ''' </summary>
    Public Function Execute(ByRef strDatabase As String, ByVal strBatch As String, ByVal dicParams As Dictionary(Of String, Object), ByVal blnCreate As Boolean) As List(Of clsResult)
        Dim lstResults As New List(Of clsResult)
        ' SQL Server's collations ignore NUL characters in text (the 清音 search relies on this).
        strBatch = strBatch.Replace(ChrW(0), "")
        SyncLock mobjLock
            For Each lstTokens As List(Of String) In SplitStatements(Tokenize(strBatch))
                Dim lstWords As List(Of String) = lstTokens.Where(Function(s) IsSignificant(s)).Take(3).Select(Function(s) s.ToUpperInvariant).ToList
                Dim objResult As New clsResult
                Try
                    ' USE in a script creates a database that does not exist, and naming an
                    ' existing one in CREATE DATABASE is accepted without error. From a client
                    ' (blnCreate False), CREATE DATABASE for a new name gives error 911 instead of
                    ' creating it. SQL Server does the opposite in each case: USE of a missing
                    ' database fails, CREATE DATABASE of an existing name fails, and CREATE
                    ' DATABASE of a new name creates it.
                    If lstWords(0) = "USE" OrElse (lstWords(0) = "CREATE" AndAlso lstWords.Count > 2 AndAlso lstWords(1) = "DATABASE") Then
                        Dim strName As String = lstTokens.Where(Function(s) IsSignificant(s)).ElementAt(If(lstWords(0) = "USE", 1, 2)).Trim("["c, "]"c)
                        If Not mdicDatabases.ContainsKey(strName) Then
                            If Not blnCreate Then Throw New clsSqlError(911, "Database '" & strName & "' does not exist. Make sure that the name is entered correctly.")
                            OpenDatabase(strName)
                        End If
                        If lstWords(0) = "USE" Then
                            objResult.strOldDatabase = strDatabase
                            strDatabase = strName
                            objResult.strNewDatabase = strName
                        End If
                    ElseIf lstWords(0) <> "SET" Then
                        Dim cnnDb As SqliteConnection = Nothing
                        If Not mdicDatabases.TryGetValue(strDatabase, cnnDb) Then Throw New clsSqlError(911, "Database '" & strDatabase & "' does not exist.")
                        RunStatement(cnnDb, Translate(lstTokens, lstWords), dicParams, objResult)
                        ' Only these statements count rows, as SQL Server does.
                        If Not {"INSERT", "UPDATE", "DELETE"}.Contains(lstWords(0)) Then objResult.lngAffected = -1
                    End If
                Catch ex As clsSqlError
                    objResult.intErrorNumber = ex.intNumber
                    objResult.strError = ex.Message
                Catch ex As SqliteException
                    SetSqliteError(objResult, ex)
                Catch ex As Exception
                    objResult.intErrorNumber = 50000
                    objResult.strError = ex.Message
                End Try
                lstResults.Add(objResult)
                ' Any error drops the rest of the batch. In SQL Server, many run-time errors, such
                ' as a key or constraint violation, end only their own statement and the batch
                ' goes on.
                If objResult.strError IsNot Nothing Then Exit For
            Next
        End SyncLock
        Return lstResults
    End Function

    ''' <summary>After the scripts: date/time columns are stored as fixed-width text, so text order is time order.</summary>
    Public Sub NormalizeDates()
        For Each cnnDb As SqliteConnection In mdicDatabases.Values
            Dim lstColumns As New List(Of String())
            Using cmdTables As SqliteCommand = cnnDb.CreateCommand
                cmdTables.CommandText = "SELECT m.name, p.name FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type='table' AND (upper(p.type) LIKE '%DATE%' OR upper(p.type) LIKE '%TIME%')"
                Using rdrColumns As SqliteDataReader = cmdTables.ExecuteReader
                    While rdrColumns.Read
                        lstColumns.Add({rdrColumns.GetString(0), rdrColumns.GetString(1)})
                    End While
                End Using
            End Using
            For Each strColumn As String() In lstColumns
                Using cmdUpdate As SqliteCommand = cnnDb.CreateCommand
                    cmdUpdate.CommandText = "UPDATE """ & strColumn(0) & """ SET """ & strColumn(1) & """ = tsql_date(""" & strColumn(1) & """)"
                    cmdUpdate.ExecuteNonQuery()
                End Using
            Next
        Next
    End Sub

    Private Sub OpenDatabase(ByVal strName As String)
        Dim cnnDb As New SqliteConnection("Data Source=" & Path.Combine(mstrDataDir, strName & ".db"))
        cnnDb.Open()
        ' GetDate() gives local time as text to the millisecond. SQL Server's GETDATE returns a
        ' datetime value rounded to steps of 1/300 of a second.
        cnnDb.CreateFunction(Of String)("GetDate", Function() Date.Now.ToString(DATE_FORMAT), False)
        cnnDb.CreateFunction(Of Object, Object)("tsql_date", Function(objValue) ToDateText(objValue), True)
        Using cmdPragma As SqliteCommand = cnnDb.CreateCommand
            ' The data is made again at each start, so nothing needs to survive a crash.
            cmdPragma.CommandText = "PRAGMA journal_mode=MEMORY; PRAGMA synchronous=OFF;"
            cmdPragma.ExecuteNonQuery()
        End Using
        mdicDatabases(strName) = cnnDb
    End Sub

    Private Shared Function ToDateText(ByVal objValue As Object) As Object
        Dim dttValue As Date
        If TypeOf objValue Is String AndAlso TryParseDate(DirectCast(objValue, String), dttValue) Then Return dttValue.ToString(DATE_FORMAT)
        Return objValue
    End Function

    Private Shared Function TryParseDate(ByVal strValue As String, ByRef dttValue As Date) As Boolean
        Return Date.TryParseExact(strValue.Trim, {DATE_FORMAT, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy/MM/dd HH:mm:ss", "yyyy/MM/dd", "yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF"},
            Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dttValue)
    End Function

    Private Shared Sub SetSqliteError(ByVal objResult As clsResult, ByVal ex As SqliteException)
        ' "SQLite Error 1: 'no such table: X'." -> the message SQL Server gives for the same fault.
        Dim strMessage As String = RegularExpressions.Regex.Replace(ex.Message, "^SQLite Error \d+: '(.*)'\.$", "$1", RegularExpressions.RegexOptions.Singleline)
        Dim mthFault As RegularExpressions.Match = RegularExpressions.Regex.Match(strMessage, "^no such (table|column): (.*)$")
        ' Only missing tables and columns get SQL Server's numbers (208, 207) and wording. Every
        ' other SQLite failure, such as a constraint violation or a syntax error, goes out as
        ' 50000 with SQLite's own text, unlike SQL Server, which gives each fault its own number.
        objResult.intErrorNumber = 50000
        objResult.strError = strMessage
        If mthFault.Success AndAlso mthFault.Groups(1).Value = "table" Then
            objResult.intErrorNumber = 208
            objResult.strError = "Invalid object name '" & mthFault.Groups(2).Value & "'."
        ElseIf mthFault.Success Then
            objResult.intErrorNumber = 207
            objResult.strError = "Invalid column name '" & mthFault.Groups(2).Value & "'."
        End If
    End Sub

    Private Shared Sub RunStatement(ByVal cnnDb As SqliteConnection, ByVal strSql As String, ByVal dicParams As Dictionary(Of String, Object), ByVal objResult As clsResult)
        Using cmdRun As SqliteCommand = cnnDb.CreateCommand
            cmdRun.CommandText = strSql
            If dicParams IsNot Nothing Then
                For Each kvpParam As KeyValuePair(Of String, Object) In dicParams
                    If strSql.IndexOf(kvpParam.Key, StringComparison.OrdinalIgnoreCase) >= 0 Then cmdRun.Parameters.AddWithValue(kvpParam.Key, kvpParam.Value)
                Next
            End If
            Using rdrRun As SqliteDataReader = cmdRun.ExecuteReader
                If rdrRun.FieldCount = 0 Then
                    objResult.lngAffected = rdrRun.RecordsAffected
                    Exit Sub
                End If
                Dim intCount As Integer = rdrRun.FieldCount
                Dim strDeclared(intCount - 1) As String
                objResult.strNames = New String(intCount - 1) {}
                For intCol As Integer = 0 To intCount - 1
                    objResult.strNames(intCol) = rdrRun.GetName(intCol)
                    strDeclared(intCol) = rdrRun.GetDataTypeName(intCol).ToUpperInvariant
                Next
                objResult.objRows = New List(Of Object())
                While rdrRun.Read
                    Dim objRow(intCount - 1) As Object
                    rdrRun.GetValues(objRow)
                    objResult.objRows.Add(objRow)
                End While
                objResult.intTypes = New enmColType(intCount - 1) {}
                For intCol As Integer = 0 To intCount - 1
                    objResult.intTypes(intCol) = DecideType(strDeclared(intCol), objResult.objRows, intCol)
                Next
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The column's type: from SQLite's declared type when the values fit it, else from the values
    ''' (integers -> int, numbers -> float, text like GetDate()'s -> datetime, other text -> nvarchar).
    ''' Converts the column's values to that type.
    ''' </summary>
    Private Shared Function DecideType(ByVal strDeclared As String, ByVal lstRows As List(Of Object()), ByVal intCol As Integer) As enmColType
        Dim lstValues As List(Of Object) = lstRows.Select(Function(o) o(intCol)).Where(Function(o) Not TypeOf o Is DBNull).ToList
        Dim blnInts As Boolean = lstValues.All(Function(o) TypeOf o Is Long)
        Dim blnNumbers As Boolean = lstValues.All(Function(o) TypeOf o Is Long OrElse TypeOf o Is Double)
        Dim dttDummy As Date
        Dim blnDates As Boolean = lstValues.All(Function(o) TypeOf o Is String AndAlso TryParseDate(DirectCast(o, String), dttDummy))
        Dim intType As enmColType
        Dim blnUnknown As Boolean = (strDeclared = "INTEGER" OrElse strDeclared = "REAL" OrElse strDeclared = "TEXT" OrElse strDeclared = "BLOB")
        If strDeclared.Contains("INT") AndAlso blnInts Then
            intType = If(strDeclared.Contains("BIGINT"), enmColType.BigInt, enmColType.Int)
        ElseIf strDeclared = "BIT" AndAlso blnInts Then
            intType = enmColType.Bit
        ElseIf (strDeclared.Contains("DATE") OrElse strDeclared.Contains("TIME")) AndAlso blnDates Then
            intType = enmColType.DateTime
        ElseIf (strDeclared.Contains("CHAR") OrElse strDeclared.Contains("TEXT") OrElse strDeclared.Contains("CLOB")) AndAlso Not blnUnknown Then
            intType = enmColType.NVarChar
        ElseIf lstValues.Count = 0 Then
            intType = enmColType.NVarChar
        ElseIf blnInts Then
            intType = enmColType.Int
        ElseIf blnNumbers Then
            intType = enmColType.Float
        ElseIf lstValues.All(Function(o) TypeOf o Is String AndAlso RegularExpressions.Regex.IsMatch(DirectCast(o, String), "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}$")) Then
            intType = enmColType.DateTime
        ElseIf lstValues.All(Function(o) TypeOf o Is Byte()) Then
            intType = enmColType.VarBinary
        Else
            intType = enmColType.NVarChar
        End If
        ' One value outside the int range turns the whole column into bigint, even if it was
        ' declared int. SQL Server reports an int column as int and refuses to store such a value.
        If intType = enmColType.Int AndAlso lstValues.Any(Function(o) CLng(o) < Integer.MinValue OrElse CLng(o) > Integer.MaxValue) Then intType = enmColType.BigInt

        For Each objRow As Object() In lstRows
            Dim objValue As Object = objRow(intCol)
            If TypeOf objValue Is DBNull Then Continue For
            Select Case intType
                Case enmColType.Int : objValue = CInt(objValue)
                Case enmColType.Bit : objValue = (CLng(objValue) <> 0)
                Case enmColType.Float : objValue = CDbl(objValue)
                Case enmColType.DateTime : TryParseDate(DirectCast(objValue, String), dttDummy) : objValue = dttDummy
                Case enmColType.NVarChar
                    If TypeOf objValue Is Double Then
                        objValue = DirectCast(objValue, Double).ToString("R", Globalization.CultureInfo.InvariantCulture)
                    ElseIf TypeOf objValue Is Byte() Then
                        objValue = Convert.ToHexString(DirectCast(objValue, Byte()))
                    Else
                        objValue = objValue.ToString
                    End If
            End Select
            objRow(intCol) = objValue
        Next
        ' The choice between nvarchar and nvarchar(max) rests on this result's values: a
        ' 4001-character text gives NVarCharMax, a 4000-character one NVarChar. SQL Server takes
        ' it from the declared type, whatever the values.
        If intType = enmColType.NVarChar AndAlso lstRows.Any(Function(o) TypeOf o(intCol) Is String AndAlso DirectCast(o(intCol), String).Length > 4000) Then intType = enmColType.NVarCharMax
        Return intType
    End Function

#Region "T-SQL -> SQLite"

    Private Shared Function IsSignificant(ByVal strToken As String) As Boolean
        Return strToken.Trim.Length > 0 AndAlso Not (strToken.StartsWith("--") OrElse strToken.StartsWith("/*"))
    End Function

    Private Shared Function IsWordChar(ByVal chrValue As Char) As Boolean
        Return Char.IsLetterOrDigit(chrValue) OrElse chrValue = "_"c OrElse chrValue = "@"c OrElse chrValue = "#"c OrElse chrValue = "$"c
    End Function

    ''' <summary>Cuts SQL into tokens: blanks, comments, 'strings' (N'..' too), [names], "names", words, single signs.</summary>
    Private Shared Function Tokenize(ByVal strSql As String) As List(Of String)
        Dim lstTokens As New List(Of String)
        Dim intPos As Integer = 0
        While intPos < strSql.Length
            Dim chrFirst As Char = strSql(intPos)
            Dim intEnd As Integer = intPos + 1
            Dim strNext As String = If(intEnd < strSql.Length, strSql(intEnd).ToString, "")
            If Char.IsWhiteSpace(chrFirst) Then
                While intEnd < strSql.Length AndAlso Char.IsWhiteSpace(strSql(intEnd))
                    intEnd += 1
                End While
            ElseIf chrFirst = "-"c AndAlso strNext = "-" Then
                intEnd = strSql.IndexOf(ChrW(10), intPos)
                If intEnd < 0 Then intEnd = strSql.Length
            ElseIf chrFirst = "/"c AndAlso strNext = "*" Then
                intEnd = strSql.IndexOf("*/", intPos + 2)
                intEnd = If(intEnd < 0, strSql.Length, intEnd + 2)
            ElseIf "'""[".Contains(chrFirst) OrElse ((chrFirst = "N"c OrElse chrFirst = "n"c) AndAlso strNext = "'") Then
                ' A doubled closing sign inside stays part of the token.
                If chrFirst = "N"c OrElse chrFirst = "n"c Then intEnd += 1
                Dim chrClose As Char = If(chrFirst = "["c, "]"c, If(chrFirst = """"c, """"c, "'"c))
                Do
                    intEnd = strSql.IndexOf(chrClose, intEnd)
                    intEnd = If(intEnd < 0, strSql.Length, intEnd + 1)
                    If intEnd >= strSql.Length OrElse strSql(intEnd) <> chrClose Then Exit Do
                    intEnd += 1
                Loop
            ElseIf IsWordChar(chrFirst) Then
                While intEnd < strSql.Length AndAlso IsWordChar(strSql(intEnd))
                    intEnd += 1
                End While
            End If
            lstTokens.Add(strSql.Substring(intPos, intEnd - intPos))
            intPos = intEnd
        End While
        Return lstTokens
    End Function

    ''' <summary>Splits at ; and before a statement word (INSERT, CREATE, USE...) that starts a new statement.</summary>
    Private Shared Function SplitStatements(ByVal lstTokens As List(Of String)) As List(Of List(Of String))
        Dim lstStatements As New List(Of List(Of String))
        Dim lstCurrent As New List(Of String)
        Dim intDepth As Integer = 0
        Dim strPrevious As String = ""
        Dim strFirst As String = ""
        Dim intWords As Integer = 0
        For Each strToken As String In lstTokens
            Dim strUpper As String = strToken.ToUpperInvariant
            If strToken = "(" Then intDepth += 1
            If strToken = ")" Then intDepth -= 1
            Dim blnStart As Boolean = intDepth = 0 AndAlso SPLIT_WORDS.Contains(strUpper) AndAlso strPrevious <> "" AndAlso
                Not (strFirst <> "SET" AndAlso {"ON", "FOR", "OF", ","}.Contains(strPrevious) AndAlso {"UPDATE", "DELETE"}.Contains(strUpper))
            ' USE takes one name; what follows on its line is the next statement.
            blnStart = blnStart OrElse (strFirst = "USE" AndAlso intWords = 2 AndAlso IsSignificant(strToken))
            If strToken = ";" OrElse blnStart Then
                If strPrevious <> "" Then lstStatements.Add(lstCurrent)
                lstCurrent = New List(Of String)
                strPrevious = ""
                strFirst = ""
                intWords = 0
                intDepth = 0
                If strToken = ";" Then Continue For
            End If
            lstCurrent.Add(strToken)
            If IsSignificant(strToken) Then
                strPrevious = strUpper
                If intWords = 0 Then strFirst = strUpper
                intWords += 1
            End If
        Next
        If strPrevious <> "" Then lstStatements.Add(lstCurrent)
        Return lstStatements
    End Function

    Private Class clsFrame
        Public blnRight As Boolean
        Public intComma As Integer = -1
        Public strLimit As String
    End Class

    ''' <summary>
    ''' SELECT TOP n / TOP (n) -> LIMIT n at the end of its query; 'text'+x and x+'text' -> ||;
    ''' RIGHT(s, n) -> substr(s, -(n)); N'text' -> 'text'. In CREATE TABLE, text columns compare
    ''' without case (COLLATE NOCASE) as SQL Server's default collation does, and (max) is dropped.
    ''' GetDate() is a function of the connection.
    ''' </summary>
    Private Shared Function Translate(ByVal lstTokens As List(Of String), ByVal lstWords As List(Of String)) As String
        Dim strOut As List(Of String) = lstTokens.Select(Function(s) If(s.Length > 1 AndAlso s(1) = "'"c AndAlso (s(0) = "N"c OrElse s(0) = "n"c), s.Substring(1), s)).ToList
        Dim blnCreateTable As Boolean = lstWords.Count > 1 AndAlso lstWords(0) = "CREATE" AndAlso lstWords(1) = "TABLE"
        Dim stkFrames As New Stack(Of clsFrame)
        stkFrames.Push(New clsFrame)
        Dim intPrev As Integer = -1
        Dim intPos As Integer = 0
        While intPos < strOut.Count
            Dim strToken As String = strOut(intPos)
            Dim strUpper As String = strToken.ToUpperInvariant
            Dim intNext As Integer = NextSignificant(strOut, intPos)
            Dim strPrevUpper As String = If(intPrev < 0, "", strOut(intPrev).ToUpperInvariant)
            If strToken = "(" Then
                stkFrames.Push(New clsFrame With {.blnRight = (strPrevUpper = "RIGHT")})
                If strPrevUpper = "RIGHT" Then strOut(intPrev) = "substr"
            ElseIf strToken = "," Then
                stkFrames.Peek.intComma = intPos
            ElseIf strToken = ")" AndAlso stkFrames.Count > 1 Then
                Dim objFrame As clsFrame = stkFrames.Pop
                If objFrame.blnRight AndAlso objFrame.intComma >= 0 Then
                    strOut(objFrame.intComma) = ", -("
                    strOut(intPos) = "))"
                End If
                If objFrame.strLimit IsNot Nothing Then strOut(intPos) = " LIMIT " & objFrame.strLimit & strOut(intPos)
            ElseIf strUpper = "TOP" AndAlso {"SELECT", "DISTINCT", "ALL"}.Contains(strPrevUpper) AndAlso intNext >= 0 Then
                ' TOP 5 or TOP (5): the tokens are blanked, the number goes to the end of this query.
                Dim intLast As Integer = intNext
                If strOut(intNext) = "(" Then intLast = NextSignificant(strOut, NextSignificant(strOut, intNext))
                stkFrames.Peek.strLimit = strOut(If(strOut(intNext) = "(", NextSignificant(strOut, intNext), intNext))
                For intBlank As Integer = intPos To intLast
                    strOut(intBlank) = " "
                Next
                intPos = intLast + 1
                Continue While
            ElseIf strToken = "+" AndAlso ((intPrev >= 0 AndAlso strOut(intPrev).StartsWith("'")) OrElse (intNext >= 0 AndAlso strOut(intNext).StartsWith("'"))) Then
                ' Only a + next to a string literal becomes ||. Two text columns or parameters
                ' joined by + stay +, which SQLite adds as numbers (values 'ab' and 'cd' give 0),
                ' where SQL Server concatenates them.
                strOut(intPos) = "||"
            ElseIf strToken.All(Function(c) Char.IsAsciiDigit(c)) AndAlso (IsComparison(strOut, intPrev) OrElse IsComparison(strOut, intNext) OrElse
                    (intPrev >= 0 AndAlso strOut(intPrev) = "-" AndAlso IsComparison(strOut, PreviousSignificant(strOut, intPrev)))) Then
                ' A number compared with a text column: SQL Server compares as numbers ('01' = 1), so the
                ' number gets numeric affinity, which SQLite then applies to the column's value too.
                If intPrev >= 0 AndAlso strOut(intPrev) = "-" AndAlso Not IsComparison(strOut, intNext) Then
                    strOut(intPrev) = ""
                    strToken = "-" & strToken
                End If
                strOut(intPos) = "CAST(" & strToken & " AS NUMERIC)"
            ElseIf blnCreateTable AndAlso strUpper = "COLLATE" AndAlso intNext >= 0 Then
                ' Whatever collation CREATE TABLE names is replaced by NOCASE. A case-sensitive or
                ' binary collation in the script still compares without case here, unlike SQL
                ' Server.
                strOut(intNext) = "NOCASE"
            ElseIf blnCreateTable AndAlso intPrev >= 0 AndAlso {"CHAR", "VARCHAR", "NCHAR", "NVARCHAR", "TEXT", "NTEXT"}.Contains(strUpper) Then
                ' The size, if any, stays; "(max)" goes, since SQLite takes only numbers there.
                Dim intAfter As Integer = intPos
                If intNext >= 0 AndAlso strOut(intNext) = "(" Then
                    Dim intSize As Integer = NextSignificant(strOut, intNext)
                    intAfter = NextSignificant(strOut, intSize)
                    If strOut(intSize).ToUpperInvariant = "MAX" Then
                        For intBlank As Integer = intNext To intAfter
                            strOut(intBlank) = " "
                        Next
                    End If
                End If
                Dim intFollow As Integer = NextSignificant(strOut, intAfter)
                ' SQLite's NOCASE folds only the ASCII letters A to Z, so 'É' and 'é' differ here,
                ' while SQL Server's case-insensitive collations treat them as equal. Trailing
                ' spaces also count here ('a' = 'a ' is false), though SQL Server ignores them in
                ' such comparisons.
                If intFollow < 0 OrElse strOut(intFollow).ToUpperInvariant <> "COLLATE" Then strOut(intAfter) &= " COLLATE NOCASE"
                intPrev = intAfter
                intPos = intAfter + 1
                Continue While
            End If
            If IsSignificant(strToken) Then intPrev = intPos
            intPos += 1
        End While
        Dim strSql As String = String.Concat(strOut)
        If stkFrames.Last.strLimit IsNot Nothing Then strSql &= " LIMIT " & stkFrames.Last.strLimit
        Return strSql
    End Function

    Private Shared Function IsComparison(ByVal lstTokens As List(Of String), ByVal intPos As Integer) As Boolean
        Return intPos >= 0 AndAlso {"=", "<", ">", "!"}.Contains(lstTokens(intPos))
    End Function

    Private Shared Function PreviousSignificant(ByVal lstTokens As List(Of String), ByVal intPos As Integer) As Integer
        For intPrev As Integer = intPos - 1 To 0 Step -1
            If IsSignificant(lstTokens(intPrev)) Then Return intPrev
        Next
        Return -1
    End Function

    Private Shared Function NextSignificant(ByVal lstTokens As List(Of String), ByVal intPos As Integer) As Integer
        For intNext As Integer = intPos + 1 To lstTokens.Count - 1
            If IsSignificant(lstTokens(intNext)) Then Return intNext
        Next
        Return -1
    End Function

#End Region

End Class

''' <summary>An error with SQL Server's number, sent to the client as an ERROR token.</summary>
Public Class clsSqlError
    Inherits Exception
    Public ReadOnly intNumber As Integer
    Public Sub New(ByVal intNumber As Integer, ByVal strMessage As String)
        MyBase.New(strMessage)
        Me.intNumber = intNumber
    End Sub
End Class
