Imports DatabaseDialog
Imports Galtarix.Cascade.Project
Imports Galtarix.Cascade.XDoc

''' <summary>
''' Drives the fuzzy lookup and the alternatives dialog through their COM wrapper classes.
''' </summary>
Public Class FuzzyAndAlternativesTests
    Implements IDisposable

    ''' <summary>
    ''' GetTempFileName creates an empty temp file; Database overwrites it with each test's records
    ''' and Dispose deletes it.
    ''' </summary>
    Private ReadOnly m_sFile As String = Path.GetTempFileName()
    ''' <summary>
    ''' Empty captions make ShowDialog fall back to the default captions from resources, which the
    ''' first test asserts; Average is the mode the ranking test starts from.
    ''' </summary>
    Private ReadOnly m_oFuzzy As New DBLookupFuzzy With {.SearchImmediately = True, .DialogCaption = "", .GroupBoxCaption = "",
                                                         .StartColumn = 0, .VisibleColumns = "", .QueryEvalMode = CscQueryEvalMode.CscQueryEvalAverage}

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(m_sFile)
    End Sub

    Private Function Database(ParamArray asLines() As String) As CscDatabase
        ' The records are written to the one file before the database is opened over it, so each
        ' call replaces what an earlier call wrote.
        File.WriteAllLines(m_sFile, asLines)
        Return New CscDatabase(m_sFile)
    End Function

    ''' <summary>
    ''' The numbers of the listed records, best first, and the dialog's captions; then OK.
    ''' </summary>
    Private Function Listed(oDatabase As CscDatabase, nMaxResults As Integer, ByRef asResult() As String, Optional ByRef asCaptions() As String = Nothing) As String()
        Dim asListed() As String = Nothing
        Dim asShown() As String = Nothing
        Using New FormDriver(Sub(f)
                                 Dim oDialog As frmLookup = DirectCast(f, frmLookup)
                                 ' SubItems(1) is the first data column after the leading Score
                                 ' column, which here is the record number.
                                 asListed = oDialog.lvwResults.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToArray()
                                 asShown = {oDialog.Text, oDialog.grpFields.Text}
                                 oDialog.btnOK.PerformClick()
                             End Sub)
            ' The step clicks OK on the row that Search selected first, so asResult holds the best
            ' match's values.
            asResult = m_oFuzzy.ShowDialog(oDatabase, nMaxResults)
        End Using
        ' Captions are copied out after the Using block because a lambda cannot assign a ByRef
        ' parameter.
        asCaptions = asShown
        Return asListed
    End Function

    <Fact>
    Public Sub MisspeltValueRanksTheRightRecordFirstAndOKReturnsIt()
        Dim oDatabase As CscDatabase = Database("No;Name;City", "1;Miller Print;Springfield", "2;Hansen Office;Springfield", "3;Smith Supplies;Capital City")
        m_oFuzzy.InitialQueryVals = {"", "Hansn Offce"}
        Dim asResult() As String = Nothing
        Dim asCaptions() As String = Nothing
        ' The misspelt name in the Name box is closest to record 2, so it ranks first; passing 2
        ' as nMaxResults later caps the list at two records.
        Assert.Equal("2", Listed(oDatabase, 5, asResult, asCaptions).First())
        Assert.Equal({"2", "Hansen Office", "Springfield"}, asResult)
        Assert.Equal({Global.DatabaseDialog.My.Resources.clsDBLookupFuzzy_lng.DefaultCaption, Global.DatabaseDialog.My.Resources.clsDBLookupFuzzy_lng.DefaultGroupCaption}, asCaptions)
        Assert.Equal(2, Listed(oDatabase, 2, asResult).Length)
    End Sub

    <Fact>
    Public Sub EachQueryEvalModeRanksAsItSays()
        ' Name and city similarities: X 1.0 and 0.0, Y 0.7 and 0.7, Z 0.9 and 0.6.
        Dim oDatabase As CscDatabase = Database("No;Name;City", "X;ABCDEFGHIJ;zzzzzzzzzz", "Y;ABCDEFGxxx;KLMNOPQxxx", "Z;ABCDEFGHIx;KLMNOPxxxx")
        ' The empty first box leaves the record number out of the query; the other two carry the
        ' exact name and city.
        m_oFuzzy.InitialQueryVals = {"", "ABCDEFGHIJ", "KLMNOPQRST"}
        Dim asResult() As String = Nothing
        ' With the similarities above, Average ranks Z (0.75) over Y (0.7) over X (0.5); the
        ' all-fields order follows each record's lower similarity, and the any-field order follows
        ' its higher one.
        Assert.Equal({"Z", "Y", "X"}, Listed(oDatabase, 3, asResult))
        m_oFuzzy.QueryEvalMode = CscQueryEvalMode.CscQueryEvalAllFields
        Assert.Equal({"Y", "Z", "X"}, Listed(oDatabase, 3, asResult))
        m_oFuzzy.QueryEvalMode = CscQueryEvalMode.CscQueryEvalAnyField
        Assert.Equal({"X", "Z", "Y"}, Listed(oDatabase, 3, asResult))
    End Sub

    <Fact>
    Public Sub ChoosingTheSecondAlternativeReturnsOneAndCancelMinusOne()
        ' The dialog lists alternatives in their stored order, so index 1 is the second one added.
        Dim oField As New CscXDocField With {.Name = "Date"}
        oField.Alternatives.Add("2026-12-01", 0.8)
        oField.Alternatives.Add("2026-12-07", 0.6)
        Dim oAlternatives As New LocatorAlternatives With {.DialogCaption = "Alternatives", .GroupBoxCaption = "Date"}
        Dim asListed() As String = Nothing
        ' The first step selects the second row and clicks OK; the second step cancels the next
        ' dialog.
        Using New FormDriver(Sub(f)
                                 Dim oDialog As Galtarix.Validation.frmLocatorAlternatives = DirectCast(f, Galtarix.Validation.frmLocatorAlternatives)
                                 asListed = oDialog.lvwAlternatives.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text).ToArray()
                                 oDialog.lvwAlternatives.Items(1).Selected = True
                                 oDialog.btnOK.PerformClick()
                             End Sub,
                             Sub(f) DirectCast(f, Galtarix.Validation.frmLocatorAlternatives).btnCancel.PerformClick())
            ' One driver serves both calls; its second step runs only once the second dialog is
            ' open.
            Assert.Equal(1, oAlternatives.ShowDialog(oField))
            Assert.Equal(-1, oAlternatives.ShowDialog(oField))
        End Using
        ' Confidence is listed with two decimals, so 0.8 shows as 0.80.
        Assert.Equal({"2026-12-01 0.80", "2026-12-07 0.60"}, asListed)
    End Sub

End Class
