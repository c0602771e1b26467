''' <summary>
''' The SQL lookup dialog: one search box per column of a table; Search finds the rows that match
''' every filled box, OK or a double-click returns the chosen row's values.
''' </summary>
Friend Class frmDBLookupSQL
    Inherits System.Windows.Forms.Form

    Friend Caption As String
    Friend CaptionGroupBox As String
    Friend TableName As String
    Friend FieldValues() As String
    Friend SearchImmediately As Boolean
    Friend MaxResults As Integer
    Friend VisibleColumns As String
    Friend StartColumn As Integer
    Friend Wildcard As Main.enumWildcard = Main.enumWildcard.WCNone
    Friend DatabaseType As Main.enumDatabaseType = Main.enumDatabaseType.Microsoft

    Friend WithEvents grpFields As New GroupBox
    Friend WithEvents btnSearch As New Button With {.Text = "&Search"}
    Friend WithEvents lvwResults As New ListView With {.View = View.Details, .FullRowSelect = True, .HideSelection = False, .MultiSelect = False}
    Friend WithEvents btnOK As New Button With {.Text = "OK"}
    Friend WithEvents btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
    Friend txtSearch() As TextBox

    Private m_oConnection As ADODB.Connection
    Private m_asColumns() As String
    Private m_aiShown() As Integer
    Private m_asResult() As String

    Public Sub New()
        StartPosition = FormStartPosition.Manual
        MinimizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(600, 420)
        AcceptButton = btnSearch
        CancelButton = btnCancel
        Controls.AddRange({grpFields, btnSearch, lvwResults, btnOK, btnCancel})
    End Sub

    ''' <summary>
    ''' Shows the dialog over the lookup's connection; the chosen row's values, or Nothing.
    ''' </summary>
    Friend Function ShowSearchDialog(ByVal oLookup As DBLookupODBC) As String()
        m_oConnection = oLookup.DBConnection
        If Not oLookup.IsConnected Then
            MessageBox.Show(My.Resources.clsDBLookupODBC_lng.NoDBConnection, Caption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return Nothing
        End If
        Dim oColumns As ADODB.Recordset = Execute("SELECT * FROM " & Quoted(TableName) & " WHERE 1 = 0", New List(Of String))
        m_asColumns = Enumerable.Range(0, oColumns.Fields.Count).Select(Function(i) oColumns.Fields(i).Name).ToArray()
        oColumns.Close()
        LayOut()
        If ShowDialog() = DialogResult.OK Then Return m_asResult
        Return Nothing
    End Function

    Private Sub LayOut()
        Text = Caption
        grpFields.Text = CaptionGroupBox
        grpFields.SetBounds(8, 8, ClientSize.Width - 16, 28 + 26 * m_asColumns.Length)
        grpFields.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ReDim txtSearch(m_asColumns.Length - 1)
        For i As Integer = 0 To m_asColumns.Length - 1
            grpFields.Controls.Add(New Label With {.Text = m_asColumns(i), .Bounds = New Rectangle(10, 23 + 26 * i, 140, 20)})
            txtSearch(i) = New TextBox With {.Bounds = New Rectangle(156, 20 + 26 * i, grpFields.Width - 166, 20), .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
            If FieldValues IsNot Nothing AndAlso i < FieldValues.Length Then txtSearch(i).Text = FieldValues(i)
            grpFields.Controls.Add(txtSearch(i))
        Next
        btnSearch.SetBounds(ClientSize.Width - 88, grpFields.Bottom + 6, 80, 26)
        btnSearch.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lvwResults.SetBounds(8, btnSearch.Bottom + 6, ClientSize.Width - 16, ClientSize.Height - btnSearch.Bottom - 46)
        lvwResults.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        btnOK.SetBounds(ClientSize.Width - 176, ClientSize.Height - 34, 80, 26)
        btnCancel.SetBounds(ClientSize.Width - 88, ClientSize.Height - 34, 80, 26)
        btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        m_aiShown = ShownColumns(m_asColumns.Length, StartColumn, VisibleColumns)
        For Each i As Integer In m_aiShown
            lvwResults.Columns.Add(m_asColumns(i), 120)
        Next
    End Sub

    Private Function Quoted(ByVal sName As String) As String
        If DatabaseType = Main.enumDatabaseType.Microsoft Then Return "[" & sName & "]"
        Return """" & sName & """"
    End Function

    Private Function Execute(ByVal sSql As String, ByVal asValues As List(Of String)) As ADODB.Recordset
        Dim oCommand As New ADODB.Command With {.ActiveConnection = m_oConnection, .CommandText = sSql}
        For Each sValue As String In asValues
            oCommand.Parameters.Append(oCommand.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, sValue.Length, sValue))
        Next
        Return oCommand.Execute()
    End Function

    ''' <summary>
    ''' Lists the rows that match every filled search box, at most MaxResults (0: all).
    ''' </summary>
    Private Sub Search()
        Dim asConditions As New List(Of String)
        Dim asValues As New List(Of String)
        For i As Integer = 0 To m_asColumns.Length - 1
            If txtSearch(i).Text <> "" Then
                asConditions.Add(Quoted(m_asColumns(i)) & If(Wildcard = Main.enumWildcard.WCNone, " = ?", " LIKE ?"))
                asValues.Add(If(Wildcard = Main.enumWildcard.WCLeft Or Wildcard = Main.enumWildcard.WCBoth, "%", "") & txtSearch(i).Text &
                             If(Wildcard = Main.enumWildcard.WCRight Or Wildcard = Main.enumWildcard.WCBoth, "%", ""))
            End If
        Next
        Dim sSql As String = "SELECT " & If(MaxResults > 0 And DatabaseType = Main.enumDatabaseType.Microsoft, "TOP " & MaxResults & " ", "") &
            "* FROM " & Quoted(TableName) & If(asConditions.Count > 0, " WHERE " & String.Join(" AND ", asConditions), "") &
            If(MaxResults > 0 And DatabaseType <> Main.enumDatabaseType.Microsoft, " LIMIT " & MaxResults, "")
        Dim oRows As ADODB.Recordset = Execute(sSql, asValues)
        lvwResults.BeginUpdate()
        lvwResults.Items.Clear()
        Do While Not oRows.EOF
            Dim asRow() As String = Enumerable.Range(0, m_asColumns.Length).Select(Function(i) Convert.ToString(oRows.Fields(i).Value)).ToArray()
            lvwResults.Items.Add(New ListViewItem(m_aiShown.Select(Function(i) asRow(i)).ToArray()) With {.Tag = asRow})
            oRows.MoveNext()
        Loop
        oRows.Close()
        lvwResults.EndUpdate()
        If lvwResults.Items.Count > 0 Then lvwResults.Items(0).Selected = True
    End Sub

    Private Sub frmDBLookupSQL_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ApplicationSettings.RestoreApplicationSettings(Me, "DatabaseDialog", "frmDBLookupSQL")
        If SearchImmediately Then Search()
    End Sub

    Private Sub frmDBLookupSQL_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ApplicationSettings.SaveApplicationSettings(Me, "DatabaseDialog", "frmDBLookupSQL")
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Search()
    End Sub

    Private Sub Choose(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click, lvwResults.DoubleClick
        If lvwResults.SelectedItems.Count = 0 Then Return
        m_asResult = CType(lvwResults.SelectedItems(0).Tag, String())
        DialogResult = DialogResult.OK
    End Sub

End Class
