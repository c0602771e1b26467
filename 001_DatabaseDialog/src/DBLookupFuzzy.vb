' Gives COM callers the fuzzy database lookup dialog. Each property passes its value straight to
' the shared member of the same name on Galtarix.Validation.DBLookupFuzzy, and ShowDialog calls
' that class's ShowDialog. Callers set the properties first and then call ShowDialog, which
' returns the string array it gets from that call unchanged. Nothing is checked or converted here.
Option Strict Off
Option Explicit On

Imports Galtarix.Cascade.Project
''' <summary>
''' This is a COM wrapper with no state of its own. Every property reads and writes
''' Galtarix.Validation.DBLookupFuzzy, so all instances share the same settings, and values set for
''' one call remain for the next.
''' </summary>
<ComClass(DBLookupFuzzy.ClassId, DBLookupFuzzy.InterfaceId)> Public Class DBLookupFuzzy

       ''' <summary>
       ''' These fixed GUIDs identify the COM class and interface in the registry; changing them
       ''' breaks COM clients built against the old ones.
       ''' </summary>
       Public Const ClassId As String = "167FA3AE-3CB0-4ae9-8136-49011B9DD853"
       Public Const InterfaceId As String = "C7083A7D-C49B-42a1-A3E9-ADB7BF84B132"

	' Define query eval mode
       <System.CLSCompliant(False)> _
       Public Property QueryEvalMode() As CscQueryEvalMode
           Get
               QueryEvalMode = Galtarix.Validation.DBLookupFuzzy.QueryEvalMode
           End Get
           Set(ByVal Value As CscQueryEvalMode)
               Galtarix.Validation.DBLookupFuzzy.QueryEvalMode = Value
           End Set
       End Property

       ' start column
       Public Property StartColumn() As Integer
           Get
               StartColumn = Galtarix.Validation.DBLookupFuzzy.StartColumn
           End Get
           Set(ByVal Value As Integer)
               Galtarix.Validation.DBLookupFuzzy.StartColumn = Value
           End Set
       End Property

       ' visible columns
       Public Property VisibleColumns() As String
           Get
               VisibleColumns = Galtarix.Validation.DBLookupFuzzy.VisibleColumns
           End Get
           Set(ByVal Value As String)
               Galtarix.Validation.DBLookupFuzzy.VisibleColumns = Value
           End Set
       End Property

       ' search immediately?
       Public Property SearchImmediately() As Boolean
           Get
               SearchImmediately = Galtarix.Validation.DBLookupFuzzy.SearchImmediately
           End Get
           Set(ByVal Value As Boolean)
               Galtarix.Validation.DBLookupFuzzy.SearchImmediately = Value
           End Set
       End Property

       ' search strings
       Public Property InitialQueryVals() As String()
           Get
               InitialQueryVals = Galtarix.Validation.DBLookupFuzzy.InitialQueryVals
           End Get
           Set(ByVal Value() As String)
               Galtarix.Validation.DBLookupFuzzy.InitialQueryVals = Value
           End Set
       End Property

       ' Dialog Caption
       Public Property DialogCaption() As String
           Get
               DialogCaption = Galtarix.Validation.DBLookupFuzzy.DialogCaption
           End Get
           Set(ByVal value As String)
               Galtarix.Validation.DBLookupFuzzy.DialogCaption = value
           End Set
       End Property

       ' GroupBoxCaption
       Public Property GroupBoxCaption() As String
           Get
               GroupBoxCaption = Galtarix.Validation.DBLookupFuzzy.GroupBoxCaption
           End Get
           Set(ByVal value As String)
               Galtarix.Validation.DBLookupFuzzy.GroupBoxCaption = value
           End Set
       End Property

	' Call the dialog
       <System.CLSCompliant(False)> _
       Public Function ShowDialog(ByVal DB As CscDatabase, ByVal nMaxResults As Integer) As String()

           ' The database and the result limit go in with each call and are not stored, so unlike
           ' the properties they do not carry over to the next call.
           ShowDialog = Galtarix.Validation.DBLookupFuzzy.ShowDialog(DB, nMaxResults)

       End Function

End Class
