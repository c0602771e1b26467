Imports System.Data.Odbc
Imports DatabaseDialog

''' <summary>
''' Drives the SQL lookup dialog through DBLookupODBC over a SQLite table reached by ODBC.
''' </summary>
Public Class DBLookupODBCTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own database file in the temp folder, named with a fresh GUID,
    ''' so tests never share a table; Dispose deletes it.
    ''' </summary>
    Private ReadOnly m_sDatabase As String = Path.Combine(Path.GetTempPath(), "lookup-" & Guid.NewGuid().ToString("N") & ".db")
    ''' <summary>
    ''' Other selects the LIMIT and double-quote dialect in frmDBLookupSQL, which SQLite accepts;
    ''' settings set on this one object carry over to every later dialog in the same test.
    ''' </summary>
    Private ReadOnly m_oLookup As New DBLookupODBC With {.DatabaseType = Main.enumDatabaseType.Other}

    Public Sub New()
        ' Builds a three-row Customers table the counts rely on: two names start with Miller, two
        ' end with Paper, two rows are in Springfield, and every name contains an e.
        Using oConnection As New OdbcConnection(ConnectionString(m_sDatabase))
            oConnection.Open()
            For Each sSql As String In {"CREATE TABLE Customers (CustomerNo TEXT, Name TEXT, City TEXT)",
                                        "INSERT INTO Customers VALUES ('1001', 'Miller Print', 'Springfield')",
                                        "INSERT INTO Customers VALUES ('1002', 'Miller Paper', 'Shelbyville')",
                                        "INSERT INTO Customers VALUES ('1003', 'Hansen Paper', 'Springfield')"}
                Call New OdbcCommand(sSql, oConnection).ExecuteNonQuery()
            Next
        End Using
        ' Removes the dialogs' saved window settings from the current user's registry, so no
        ' position left by an earlier test is restored; False keeps it from throwing when the key
        ' is absent.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\VB and VBA Program Settings\DatabaseDialog", False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The connection is closed first so the database file is no longer held open when it is
        ' deleted.
        m_oLookup.CloseConnection()
        File.Delete(m_sDatabase)
    End Sub

    Private Shared Function ConnectionString(sDatabase As String) As String
        ' SQLite3 names the ODBC driver to load, so the SQLite ODBC driver must be installed for
        ' these tests to connect.
        Return "Driver=SQLite3;Database=" & sDatabase
    End Function

    Private Shared Function Dialog(oForm As Form) As frmDBLookupSQL
        ' Steps reach the dialog's controls through this cast, so the form the driver hands to a
        ' step must be the SQL lookup dialog.
        Return DirectCast(oForm, frmDBLookupSQL)
    End Function

    Private Function Lookup(oDriver As FormDriver, Optional sConnection As String = Nothing) As String()
        Using oDriver
            ' Disposing the driver when ShowDialog returns stops its timer, so leftover steps
            ' never drive a later dialog; a Nothing connection falls back to the test's own
            ' database.
            Return m_oLookup.ShowDialog(If(sConnection, ConnectionString(m_sDatabase)), "Customers")
        End Using
    End Function

    ''' <summary>
    ''' How many rows the dialog finds at once for the first search values, then Cancel.
    ''' </summary>
    Private Function Found(ParamArray asValues() As String) As Integer
        ' -1 marks a step that never ran, so a dialog that failed to open breaks the count
        ' assertion instead of reading as zero rows.
        Dim nFound As Integer = -1
        m_oLookup.InitialQueryVals = asValues
        ' Load then runs Search before the driver's first step, so the step sees the rows found
        ' for InitialQueryVals; index 0 is the CustomerNo box, so ("", "Miller") searches Name
        ' only.
        m_oLookup.SearchImmediately = True
        Assert.Null(Lookup(New FormDriver(Sub(f)
                                               nFound = Dialog(f).lvwResults.Items.Count
                                               Dialog(f).btnCancel.PerformClick()
                                           End Sub)))
        Return nFound
    End Function

    <Fact>
    Public Sub SearchWithTwoValuesAndOKReturnsTheChosenRow()
        Dim asShown() As String = Nothing
        Dim asResult() As String = Lookup(New FormDriver(
            Sub(f)
                ' Search joins the filled boxes' conditions with AND, so only 1003 matches both
                ' the city and the exact name.
                Dialog(f).txtSearch(2).Text = "Springfield"
                Dialog(f).txtSearch(1).Text = "Hansen Paper"
                ' The driver runs the second step on a later tick, after this click has filled the
                ' list.
                Dialog(f).btnSearch.PerformClick()
            End Sub,
            Sub(f)
                asShown = Dialog(f).lvwResults.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
                ' OK returns the selected row's Tag, which holds every column's value, not only
                ' the listed ones.
                Dialog(f).lvwResults.Items(0).Selected = True
                Dialog(f).btnOK.PerformClick()
            End Sub))
        Assert.Equal({"1003"}, asShown)
        Assert.Equal({"1003", "Hansen Paper", "Springfield"}, asResult)
    End Sub

    <Fact>
    Public Sub WildcardPlacementAndMaxResultsChangeWhatIsFound()
        ' With no wildcard set, Miller must equal a whole name, so nothing is found; WCRight makes
        ' it Miller% (two rows), and Paper% finds nothing until WCLeft makes it %Paper.
        Assert.Equal(0, Found("", "Miller"))
        m_oLookup.Wildcard = Main.enumWildcard.WCRight
        Assert.Equal(2, Found("", "Miller"))
        Assert.Equal(0, Found("", "Paper"))
        m_oLookup.Wildcard = Main.enumWildcard.WCLeft
        Assert.Equal(2, Found("", "Paper"))
        m_oLookup.Wildcard = Main.enumWildcard.WCBoth
        ' With both sides, %e% matches all three names; MaxODBCResults 2 then adds LIMIT 2 in this
        ' dialect and cuts the same search to two rows.
        Assert.Equal(3, Found("", "e"))
        m_oLookup.MaxODBCResults = 2
        Assert.Equal(2, Found("", "e"))
    End Sub

    <Fact>
    Public Sub ConnectionFailuresAreReportedAndReturnNothing()
        ' A driver with no steps only answers message boxes and records their texts; the assertion
        ' expects one message per failed call, in call order.
        Using oDriver As New FormDriver()
            Assert.Null(m_oLookup.ShowDialog("", "Customers"))
            Assert.Null(m_oLookup.ShowDialog("Driver=NoSuchDriver;Database=" & m_sDatabase, "Customers"))
            Assert.Equal({Global.DatabaseDialog.My.Resources.clsDBLookupODBC_lng.EmptyConnectionString, Global.DatabaseDialog.My.Resources.clsDBLookupODBC_lng.NoDBConnection}, oDriver.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectionIsOpenedAgainAfterCloseAndForAnotherDatabase()
        ' The copy keeps only customer 1002, so a count of one proves the lookup reached the other
        ' file rather than reusing the first connection.
        Dim sOther As String = Path.Combine(Path.GetTempPath(), "lookup-" & Guid.NewGuid().ToString("N") & ".db")
        File.Copy(m_sDatabase, sOther)
        Using oConnection As New OdbcConnection(ConnectionString(sOther))
            oConnection.Open()
            Call New OdbcCommand("DELETE FROM Customers WHERE CustomerNo <> '1002'", oConnection).ExecuteNonQuery()
        End Using
        ' Found() fills no box, so every row is listed; the call after CloseConnection must open a
        ' connection again to find the three rows.
        Assert.Equal(3, Found())
        m_oLookup.CloseConnection()
        Assert.Equal(3, Found())
        Dim nFound As Integer
        Lookup(New FormDriver(Sub(f)
                                  nFound = Dialog(f).lvwResults.Items.Count
                                  Dialog(f).btnCancel.PerformClick()
                              End Sub), ConnectionString(sOther))
        Assert.Equal(1, nFound)
        File.Delete(sOther)
    End Sub

    ''' <summary>
    ''' Where the dialog opens after the given position was saved; it is then moved and closed.
    ''' </summary>
    Private Function OpenedAt(iLeft As Integer, iTop As Integer) As Rectangle
        ' Writes the window settings into the same store that GetSetting reads, before the dialog
        ' opens and restores them on Load.
        SaveSetting("DatabaseDialog", "frmDBLookupSQL", "WindowState", "0")
        SaveSetting("DatabaseDialog", "frmDBLookupSQL", "WindowTop", iTop.ToString())
        SaveSetting("DatabaseDialog", "frmDBLookupSQL", "WindowLeft", iLeft.ToString())
        SaveSetting("DatabaseDialog", "frmDBLookupSQL", "WindowHeight", "300")
        SaveSetting("DatabaseDialog", "frmDBLookupSQL", "WindowWidth", "500")
        Dim oBounds As Rectangle
        ' Bounds are read in the step, after Load has restored them; moving the window to Left 42
        ' and cancelling then checks that closing saves the new position.
        Lookup(New FormDriver(Sub(f)
                                  oBounds = f.Bounds
                                  f.Left = 42
                                  Dialog(f).btnCancel.PerformClick()
                              End Sub))
        Assert.Equal("42", GetSetting("DatabaseDialog", "frmDBLookupSQL", "WindowLeft"))
        Return oBounds
    End Function

    <Fact>
    Public Sub SavedWindowPositionComesBackUnlessItIsOffScreen()
        Assert.Equal(New Rectangle(150, 100, 500, 300), OpenedAt(150, 100))
        Dim oScreen As Size = Screen.PrimaryScreen.Bounds.Size
        ' A saved position of -5000, -5000 lies off the screen, so the dialog instead opens
        ' centred on the primary screen at two thirds its width and half its height; on 1920 by
        ' 1080 that is 320, 270, 1280, 540.
        Assert.Equal(New Rectangle(oScreen.Width \ 6, oScreen.Height \ 4, 2 * oScreen.Width \ 3, oScreen.Height \ 2), OpenedAt(-5000, -5000))
    End Sub

End Class
