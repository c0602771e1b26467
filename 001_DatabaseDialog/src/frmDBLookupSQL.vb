''' <summary>
''' The SQL lookup dialog over one table of an ODBC data source: Search finds the rows that match
''' every filled box, widened as Wildcard says.
''' </summary>
Friend Class frmDBLookupSQL
    Inherits frmLookup

    ''' <summary>
    ''' Set by the caller before ShowSearchDialog; Quoted wraps it in brackets or double quotes as
    ''' DatabaseType says.
    ''' </summary>
    Friend TableName As String
    Friend Wildcard As Main.enumWildcard = Main.enumWildcard.WCNone
    Friend DatabaseType As Main.enumDatabaseType = Main.enumDatabaseType.Microsoft

    ''' <summary>
    ''' Taken from the lookup object; the dialog does not close it, so it outlives the dialog.
    ''' </summary>
    Private m_oConnection As ADODB.Connection

    ''' <summary>
    ''' Shows the dialog over the lookup's connection; the chosen row's values, or Nothing.
    ''' </summary>
    Friend Function ShowSearchDialog(ByVal oLookup As DBLookupODBC) As String()
        m_oConnection = oLookup.DBConnection
        ' A failed connection shows a warning and returns Nothing without opening the dialog.
        If Not oLookup.IsConnected Then
            MessageBox.Show(My.Resources.clsDBLookupODBC_lng.NoDBConnection, Caption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return Nothing
        End If
        ' WHERE 1 = 0 returns no rows but still gives the table's column names, which become the
        ' search boxes and list columns in table order.
        Dim oColumns As ADODB.Recordset = Execute("SELECT * FROM " & Quoted(TableName) & " WHERE 1 = 0", New List(Of String))
        Dim asColumns() As String = Enumerable.Range(0, oColumns.Fields.Count).Select(Function(i) oColumns.Fields(i).Name).ToArray()
        oColumns.Close()
        Return ShowLookup(asColumns)
    End Function

    Private Function Quoted(ByVal sName As String) As String
        If DatabaseType = Main.enumDatabaseType.Microsoft Then Return "[" & sName & "]"
        Return """" & sName & """"
    End Function

    Private Function Execute(ByVal sSql As String, ByVal asValues As List(Of String)) As ADODB.Recordset
        Dim oCommand As New ADODB.Command With {.ActiveConnection = m_oConnection, .CommandText = sSql}
        For Each sValue As String In asValues
            ' Each value binds to the next ? in order, so asValues must follow the order of the
            ' conditions; its size is the value's length, wildcards included.
            oCommand.Parameters.Append(oCommand.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, sValue.Length, sValue))
        Next
        Return oCommand.Execute()
    End Function

    ''' <summary>
    ''' Lists the rows that match every filled search box, at most MaxResults (0: all).
    ''' </summary>
    Protected Overrides Sub Search()
        Dim asConditions As New List(Of String)
        Dim asValues As New List(Of String)
        ' ShowLookup made one search box per column, so index i pairs a box with its column.
        For i As Integer = 0 To m_asColumns.Length - 1
            If txtSearch(i).Text <> "" Then
                ' For example, WCBoth and "e" in Name gives "Name" LIKE ? bound to %e%; an empty
                ' box adds no condition, and with none at all every row is listed.
                asConditions.Add(Quoted(m_asColumns(i)) & If(Wildcard = Main.enumWildcard.WCNone, " = ?", " LIKE ?"))
                asValues.Add(If(Wildcard = Main.enumWildcard.WCLeft Or Wildcard = Main.enumWildcard.WCBoth, "%", "") & txtSearch(i).Text &
                             If(Wildcard = Main.enumWildcard.WCRight Or Wildcard = Main.enumWildcard.WCBoth, "%", ""))
            End If
        Next
        ' The limit goes where the dialect wants it: SELECT TOP 2 * FROM [Customers] for
        ' Microsoft, SELECT * FROM "Customers" LIMIT 2 otherwise; a MaxResults of 0 adds neither.
        Dim sSql As String = "SELECT " & If(MaxResults > 0 And DatabaseType = Main.enumDatabaseType.Microsoft, "TOP " & MaxResults & " ", "") &
            "* FROM " & Quoted(TableName) & If(asConditions.Count > 0, " WHERE " & String.Join(" AND ", asConditions), "") &
            If(MaxResults > 0 And DatabaseType <> Main.enumDatabaseType.Microsoft, " LIMIT " & MaxResults, "")
        Dim oRows As ADODB.Recordset = Execute(sSql, asValues)
        Do While Not oRows.EOF
            ' Every column is converted to text, a DBNull becoming an empty string, so the row's
            ' Tag holds all values even when only some are listed.
            ListRow(Enumerable.Range(0, m_asColumns.Length).Select(Function(i) Convert.ToString(oRows.Fields(i).Value)).ToArray())
            oRows.MoveNext()
        Loop
        oRows.Close()
    End Sub

End Class
