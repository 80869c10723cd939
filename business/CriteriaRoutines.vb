' The check of a where clause a person types (advanced search criteria, association search criteria, saved
' criteria) that the search pages call by name before CheckCriteria runs it and before it is kept.
Imports System.Text.RegularExpressions

Public Module CriteriaRoutines

    ' The words a typed where clause may put before "(": operators, and functions of the row's own values.
    Private ReadOnly CriteriaCalls As New HashSet(Of String)(New String() {"and", "or", "not", "in", "like", "ilike",
        "between", "is", "case", "when", "then", "else", "any", "some", "all", "from", "upper", "lower", "trim", "ltrim", "rtrim",
        "btrim", "length", "char_length", "substring", "substr", "left", "right", "replace", "position", "strpos", "coalesce",
        "isnull", "nullif", "greatest", "least", "cast", "extract", "date_part", "date_trunc", "to_char", "to_date",
        "to_timestamp", "now", "getdate", "abs", "round", "floor", "ceiling", "ceil", "concat", "lpad", "rpad"}, StringComparer.OrdinalIgnoreCase)

    ' True when Criteria only filters the rows it runs on: no ";" or comment that ends the clause, no ")" that
    ' closes a bracket the page put around it, no subquery (select, table, values), no call but those in
    ' CriteriaCalls, and no E'...' or $...$ text, whose end PostgreSQL finds elsewhere than at the next lone
    ' quote. Quoted text ('...', N'...') is skipped.
    Public Function IsPlainCriteria(ByVal Criteria As String) As Boolean
        Dim depth As Integer = 0
        For Each m As Match In Regex.Matches(Criteria & "", "N?'(?:[^']|'')*'|(""(?:[^""]|"""")*""|\w+)(\s*\(|')?|;|--|/\*|\$|.", RegexOptions.Singleline)
            Dim word As String = m.Groups(1).Value.Trim(""""c)
            If m.Value = "(" OrElse m.Groups(2).Value.EndsWith("(") Then depth += 1
            If m.Value = ")" Then depth -= 1
            If depth < 0 OrElse m.Value = ";" OrElse m.Value = "--" OrElse m.Value = "/*" OrElse m.Value = "$" Then Return False
            If word = "" Then Continue For
            If Array.IndexOf(New String() {"select", "table", "values"}, word.ToLowerInvariant()) >= 0 Then Return False
            If m.Groups(2).Value = "'" Then Return False
            If m.Groups(2).Value.EndsWith("(") AndAlso Not CriteriaCalls.Contains(word) Then Return False
        Next
        Return depth = 0
    End Function

End Module
