''' <summary>
''' The layout and the choice of the lookup dialogs: one search box per column, Search, a result
''' list of the shown columns, and OK or a double-click that returns the chosen row's values. The
''' window's position is restored on open and saved on close.
''' </summary>
Friend MustInherit Class frmLookup
    Inherits System.Windows.Forms.Form

    Friend Caption As String
    Friend CaptionGroupBox As String
    Friend FieldValues() As String
    Friend SearchImmediately As Boolean
    Friend MaxResults As Integer
    Friend VisibleColumns As String
    Friend StartColumn As Integer

    Friend WithEvents grpFields As New GroupBox
    Friend WithEvents btnSearch As New Button With {.Text = "&Search"}
    Friend WithEvents lvwResults As New ListView With {.View = View.Details, .FullRowSelect = True, .HideSelection = False, .MultiSelect = False}
    Friend WithEvents btnOK As New Button With {.Text = "OK"}
    Friend WithEvents btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
    Friend txtSearch() As TextBox

    Protected m_asColumns() As String
    Private m_aiShown() As Integer
    Private m_asResult() As String

    Protected Sub New()
        StartPosition = FormStartPosition.Manual
        MinimizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(600, 420)
        AcceptButton = btnSearch
        CancelButton = btnCancel
        Controls.AddRange({grpFields, btnSearch, lvwResults, btnOK, btnCancel})
    End Sub

    ''' <summary>
    ''' Finds the rows for the search boxes and lists them with ListRow.
    ''' </summary>
    Protected MustOverride Sub Search()

    ''' <summary>
    ''' Lays the dialog out for the columns (with a leading result column when one is named), shows
    ''' it and returns the chosen row, or Nothing.
    ''' </summary>
    Protected Function ShowLookup(ByVal asColumns() As String, Optional ByVal sLeadingColumn As String = Nothing) As String()
        m_asColumns = asColumns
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
        If sLeadingColumn IsNot Nothing Then lvwResults.Columns.Add(sLeadingColumn, 60)
        m_aiShown = ShownColumns(m_asColumns.Length, StartColumn, VisibleColumns)
        For Each i As Integer In m_aiShown
            lvwResults.Columns.Add(m_asColumns(i), 120)
        Next
        If ShowDialog() = DialogResult.OK Then Return m_asResult
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds a row of values to the result list: the leading text, when given, then the shown columns.
    ''' </summary>
    Protected Sub ListRow(ByVal asRow() As String, Optional ByVal sLeading As String = Nothing)
        Dim asTexts As IEnumerable(Of String) = m_aiShown.Select(Function(i) asRow(i))
        If sLeading IsNot Nothing Then asTexts = {sLeading}.Concat(asTexts)
        lvwResults.Items.Add(New ListViewItem(asTexts.ToArray()) With {.Tag = asRow})
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        lvwResults.BeginUpdate()
        lvwResults.Items.Clear()
        Search()
        lvwResults.EndUpdate()
        If lvwResults.Items.Count > 0 Then lvwResults.Items(0).Selected = True
    End Sub

    Private Sub frmLookup_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ApplicationSettings.RestoreApplicationSettings(Me, "DatabaseDialog", Me.GetType().Name)
        If SearchImmediately Then btnSearch.PerformClick()
    End Sub

    Private Sub frmLookup_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ApplicationSettings.SaveApplicationSettings(Me, "DatabaseDialog", Me.GetType().Name)
    End Sub

    Private Sub Choose(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click, lvwResults.DoubleClick
        If lvwResults.SelectedItems.Count = 0 Then Return
        m_asResult = CType(lvwResults.SelectedItems(0).Tag, String())
        DialogResult = DialogResult.OK
    End Sub

End Class
