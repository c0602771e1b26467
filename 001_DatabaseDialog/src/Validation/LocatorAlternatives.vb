Imports Galtarix.Cascade.XDoc

Namespace Global.Galtarix.Validation

    ''' <summary>
    ''' The dialog that lets the user choose one of a locator field's alternatives; its captions are
    ''' shared by every caller.
    ''' </summary>
    Public Class LocatorAlternatives

        ''' <summary>
        ''' Shared fields, so a caption set by one caller stays set for every later caller in the
        ''' process.
        ''' </summary>
        Public Shared DialogCaption As String = ""
        Public Shared GroupBoxCaption As String = ""

        ''' <summary>
        ''' The index of the alternative the user chooses, or -1 when cancelled.
        ''' </summary>
        Public Shared Function ShowDialog(ByVal oField As CscXDocField, ByVal sCaption As String, ByVal sGroupCaption As String) As Integer
            ' Each call builds a new form and disposes it after it closes, so the list never holds
            ' alternatives from an earlier field.
            Using oForm As New frmLocatorAlternatives
                Return oForm.ShowAlternatives(oField, sCaption, sGroupCaption)
            End Using
        End Function

    End Class

    ''' <summary>
    ''' Lists the alternatives, text and confidence, in their order.
    ''' </summary>
    Friend Class frmLocatorAlternatives
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Bounds fit the 400 by 270 client area set in New; the anchors make the list grow with
        ''' the window and keep the buttons at the bottom right.
        ''' </summary>
        Friend WithEvents grpAlternatives As New GroupBox With {.Bounds = New Rectangle(8, 8, 384, 220), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        ''' <summary>
        ''' With single selection, SelectedIndices(0) is the one chosen row when OK closes the
        ''' dialog.
        ''' </summary>
        Friend WithEvents lvwAlternatives As New ListView With {.View = View.Details, .FullRowSelect = True, .HideSelection = False, .MultiSelect = False, .Bounds = New Rectangle(10, 20, 364, 190), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        Friend WithEvents btnOK As New Button With {.Text = "OK", .Bounds = New Rectangle(224, 236, 80, 26), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        ''' <summary>
        ''' Only Cancel closes the dialog by its own DialogResult; OK goes through Choose, which
        ''' sets the result only when a row is selected.
        ''' </summary>
        Friend WithEvents btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Bounds = New Rectangle(312, 236, 80, 26), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}

        Friend Sub New()
            ' Manual placement lets the position restored on Load take effect instead of a
            ' system-chosen one.
            StartPosition = FormStartPosition.Manual
            MinimizeBox = False
            ShowInTaskbar = False
            ClientSize = New Size(400, 270)
            ' Escape clicks Cancel; no AcceptButton is set, so Enter does not choose a row.
            CancelButton = btnCancel
            lvwAlternatives.Columns.Add("Alternative", 260)
            lvwAlternatives.Columns.Add("Confidence", 90)
            grpAlternatives.Controls.Add(lvwAlternatives)
            Controls.AddRange({grpAlternatives, btnOK, btnCancel})
        End Sub

        Friend Function ShowAlternatives(ByVal oField As CscXDocField, ByVal sCaption As String, ByVal sGroupCaption As String) As Integer
            Text = sCaption
            grpAlternatives.Text = sGroupCaption
            ' Each alternative becomes a row of its text and its confidence with two decimals, in
            ' the field's order, so a row's index is the alternative's index.
            For i As Integer = 0 To oField.Alternatives.Count - 1
                lvwAlternatives.Items.Add(New ListViewItem({oField.Alternatives(i).Text, oField.Alternatives(i).Confidence.ToString("0.00")}))
            Next
            ' The first row is preselected, so OK at once returns 0; with no alternatives nothing
            ' is selected and OK leaves the dialog open.
            If lvwAlternatives.Items.Count > 0 Then lvwAlternatives.Items(0).Selected = True
            ' Any other way of closing, such as Cancel, Escape or the close box, returns -1.
            If ShowDialog() = DialogResult.OK Then Return lvwAlternatives.SelectedIndices(0)
            Return -1
        End Function

        ''' <summary>
        ''' Serves both the OK click and a double-click on a row; without a selection the dialog
        ''' stays open.
        ''' </summary>
        Private Sub Choose(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click, lvwAlternatives.DoubleClick
            If lvwAlternatives.SelectedItems.Count > 0 Then DialogResult = DialogResult.OK
        End Sub

        Private Sub frmLocatorAlternatives_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            ' Settings are kept under this form's own name, apart from the lookup dialogs'
            ' settings.
            DatabaseDialog.ApplicationSettings.RestoreApplicationSettings(Me, "DatabaseDialog", "frmLocatorAlternatives")
        End Sub

        ''' <summary>
        ''' Runs on every close, so the position is saved whether a row was chosen or not.
        ''' </summary>
        Private Sub frmLocatorAlternatives_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            DatabaseDialog.ApplicationSettings.SaveApplicationSettings(Me, "DatabaseDialog", "frmLocatorAlternatives")
        End Sub

    End Class

End Namespace
