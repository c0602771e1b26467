''' <summary>
''' Example caller of the dialogs, as a validation script calls them: the SQL lookup over the
''' Customers table of the SQLite database named on the command line, the fuzzy lookup over the
''' vendors.txt beside the program, and the alternatives of a field.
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

        Dim oFuzzy As New DatabaseDialog.DBLookupFuzzy
        oFuzzy.InitialQueryVals = {"", "Hansn Ofice"}
        oFuzzy.SearchImmediately = True
        Dim sVendors As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "vendors.txt")
        Print("DBLookupFuzzy", oFuzzy.ShowDialog(New Galtarix.Cascade.Project.CscDatabase(sVendors), 3))

        Dim oField As New Galtarix.Cascade.XDoc.CscXDocField With {.Name = "InvoiceDate"}
        oField.Alternatives.Add("2026-12-01", 0.82)
        oField.Alternatives.Add("2026-12-07", 0.64)
        oField.Alternatives.Add("2026-11-30", 0.21)
        Dim oAlternatives As New DatabaseDialog.LocatorAlternatives With {.DialogCaption = "Locator Alternatives", .GroupBoxCaption = oField.Name}
        Console.WriteLine("LocatorAlternatives: " & oAlternatives.ShowDialog(oField))
    End Sub

    Private Sub Print(ByVal sDialog As String, ByVal asValues() As String)
        Console.WriteLine(sDialog & ": " & If(asValues Is Nothing, "cancelled", String.Join(" | ", asValues)))
    End Sub

End Module
