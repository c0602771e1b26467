Imports Galtarix.Cascade.Project

Namespace Global.Galtarix.Validation

    ''' <summary>
    ''' The fuzzy lookup dialog over a project database; its settings are shared by every caller.
    ''' </summary>
    Public Class DBLookupFuzzy

        Public Shared QueryEvalMode As CscQueryEvalMode = CscQueryEvalMode.CscQueryEvalAverage
        Public Shared StartColumn As Integer = 0
        Public Shared VisibleColumns As String = ""
        Public Shared SearchImmediately As Boolean = False
        Public Shared InitialQueryVals() As String = Nothing
        Public Shared DialogCaption As String = ""
        Public Shared GroupBoxCaption As String = ""

        ''' <summary>
        ''' Shows the dialog over the database, with at most nMaxResults matches; the chosen record's
        ''' values, or Nothing.
        ''' </summary>
        Public Shared Function ShowDialog(ByVal oDatabase As CscDatabase, ByVal nMaxResults As Integer) As String()
            Using oForm As New frmDBLookupFuzzy(oDatabase)
                oForm.Caption = If(Len(DialogCaption) = 0, DatabaseDialog.My.Resources.clsDBLookupFuzzy_lng.DefaultCaption, DialogCaption)
                oForm.CaptionGroupBox = If(Len(GroupBoxCaption) = 0, DatabaseDialog.My.Resources.clsDBLookupFuzzy_lng.DefaultGroupCaption, GroupBoxCaption)
                oForm.FieldValues = InitialQueryVals
                oForm.SearchImmediately = SearchImmediately
                oForm.MaxResults = nMaxResults
                oForm.VisibleColumns = VisibleColumns
                oForm.StartColumn = StartColumn
                oForm.EvalMode = QueryEvalMode
                Return oForm.ShowSearchDialog()
            End Using
        End Function

    End Class

    ''' <summary>
    ''' Lists the database's best matches to the search boxes, best first with their scores.
    ''' </summary>
    Friend Class frmDBLookupFuzzy
        Inherits DatabaseDialog.frmLookup

        Friend EvalMode As CscQueryEvalMode
        Private ReadOnly m_oDatabase As CscDatabase

        Friend Sub New(ByVal oDatabase As CscDatabase)
            m_oDatabase = oDatabase
        End Sub

        Friend Function ShowSearchDialog() As String()
            Return ShowLookup(Enumerable.Range(0, m_oDatabase.FieldCount).Select(Function(i) m_oDatabase.FieldName(i)).ToArray(), "Score")
        End Function

        Protected Overrides Sub Search()
            For Each oResult As CscDatabaseResult In m_oDatabase.Search(txtSearch.Select(Function(t) t.Text).ToArray(), EvalMode, MaxResults)
                ListRow(oResult.Fields, oResult.Score.ToString("0.00"))
            Next
        End Sub

    End Class

End Namespace
