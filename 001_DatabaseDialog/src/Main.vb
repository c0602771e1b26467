''' <summary>
''' Settings shared by the lookup dialogs.
''' </summary>
Public Module Main

    ''' <summary>
    ''' Where the SQL lookup widens a search value with wildcards: not at all (the value must match
    ''' exactly), before it, after it or on both sides.
    ''' </summary>
    Public Enum enumWildcard
        WCNone = 0
        WCLeft = 1
        WCRight = 2
        WCBoth = 3
    End Enum

    ''' <summary>
    ''' The SQL dialect of the lookup's data source: Microsoft's (TOP n, [names]) or the others'
    ''' (LIMIT n, "names").
    ''' </summary>
    Public Enum enumDatabaseType
        Microsoft = 0
        Other = 1
    End Enum

    ''' <summary>
    ''' The columns that a result list shows: from StartColumn on, those that VisibleColumns lists
    ''' (zero-based column numbers, separated by commas or semicolons), or all when it is empty.
    ''' </summary>
    Friend Function ShownColumns(ByVal nColumns As Integer, ByVal StartColumn As Integer, ByVal VisibleColumns As String) As Integer()
        Dim aiListed() As Integer = If(VisibleColumns, "").Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) CInt(s.Trim())).ToArray()
        Return Enumerable.Range(0, nColumns).Where(Function(i) i >= StartColumn AndAlso (aiListed.Length = 0 OrElse aiListed.Contains(i))).ToArray()
    End Function

End Module
