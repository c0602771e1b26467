Imports System.Reflection

''' <summary>
''' Drives the forms of the thread that creates it from a WinForms timer, as a user would: each open
''' message box is recorded and answered with Answer; when none is open, the next step runs on the
''' last opened other form; a run that is still open after a minute is closed.
''' </summary>
Public Class FormDriver
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK
    Private ReadOnly m_oSteps As New Queue(Of Action(Of Form))
    Private WithEvents m_oTimer As New Timer With {.Interval = 250}
    Private ReadOnly m_dtGiveUp As Date = Now.AddSeconds(60)

    Public Sub New(ParamArray aSteps() As Action(Of Form))
        For Each oStep As Action(Of Form) In aSteps
            m_oSteps.Enqueue(oStep)
        Next
        m_oTimer.Start()
    End Sub

    Private Sub m_oTimer_Tick(sender As Object, e As EventArgs) Handles m_oTimer.Tick
        Dim aForms() As Form = Application.OpenForms.Cast(Of Form)().ToArray()
        If Now > m_dtGiveUp Then
            Messages.Add("gave up")
            Array.ForEach(aForms, Sub(f) f.Close())
            Return
        End If
        For Each oForm As Form In aForms
            Dim oText As FieldInfo = oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If oText IsNot Nothing Then
                Messages.Add(CStr(oText.GetValue(oForm)))
                Dim oButton As Button = oForm.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = Answer)
                If oButton Is Nothing Then oForm.Close() Else oButton.PerformClick()
                Return
            End If
        Next
        ' The step runs after this tick, so that a message box it opens gets the next ticks.
        If m_oSteps.Count > 0 AndAlso aForms.Length > 0 Then
            Dim oStep As Action(Of Form) = m_oSteps.Dequeue()
            Dim oForm As Form = aForms.Last()
            oForm.BeginInvoke(Sub() oStep(oForm))
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oTimer.Dispose()
    End Sub

End Class
