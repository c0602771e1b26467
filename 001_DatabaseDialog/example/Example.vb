''' <summary>
''' Example caller of the dialogs, as a validation script calls them: the SQL lookup over the
''' Customers table of the SQLite database named on the command line.
''' </summary>
Module Example

    Sub Main(ByVal asArgs() As String)
        Dim oLookup As New DatabaseDialog.DBLookupODBC
        oLookup.DatabaseType = DatabaseDialog.Main.enumDatabaseType.Other
        oLookup.Wildcard = DatabaseDialog.Main.enumWildcard.WCBoth
        oLookup.InitialQueryVals = {"", "Miller"}
        oLookup.SearchImmediately = True
        Print("DBLookupODBC", oLookup.ShowDialog("Driver=SQLite3;Database=" & asArgs(0), "Customers"))
        oLookup.CloseConnection()
    End Sub

    Private Sub Print(ByVal sDialog As String, ByVal asValues() As String)
        Console.WriteLine(sDialog & ": " & If(asValues Is Nothing, "cancelled", String.Join(" | ", asValues)))
    End Sub

End Module
