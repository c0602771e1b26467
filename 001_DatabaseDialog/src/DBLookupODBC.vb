' Gives COM callers an SQL search dialog (frmDBLookupSQL) over one table, reached through an ADO
' connection string. Callers set the properties on this instance, then call ShowDialog, which
' copies them onto a new form, passes the form this object, and returns what ShowSearchDialog
' returns. The Friend property DBConnection opens the connection only when it is first needed. It
' reopens it only when the connection string given to ShowDialog has changed, so one connection
' serves later dialogs until CloseConnection is called.
Option Strict Off
Option Explicit On

Imports Galtarix.Cascade.Project
<ComClass(DBLookupODBC.ClassId, DBLookupODBC.InterfaceId)> Public Class DBLookupODBC

       ''' <summary>
       ''' Fixed COM GUIDs; changing them breaks existing COM clients.
       ''' </summary>
       Public Const ClassId As String = "0D8DC788-6B42-4eec-9D78-BC64D2A21F5C"
       Public Const InterfaceId As String = "4635C136-1495-4973-974B-3B64F93C11E6"

       ' variables defining the dialog properties
       Private m_sDialogCaption As String
       Private m_sGroupBoxCaption As String

       Private m_StartColumn As Integer = 0
       Private m_MaxODBCResults As Integer = 0
       Private m_VisibleColumns As String = ""
       Private m_WildCard As Main.enumWildcard = Main.enumWildcard.WCNone
       Private m_DatabaseType As Main.enumDatabaseType = Main.enumDatabaseType.Microsoft
       Private m_DBConnection As ADODB.Connection
       ''' <summary>
       ''' The connection string the current connection was opened with; DBConnection compares it
       ''' with m_DBConnectionString to see whether the connection must be rebuilt.
       ''' </summary>
       Private m_CurrentDBConnectionString As String
       Private m_DBConnectionString As String
       Private m_bIsConnected As Boolean = False
       Private m_bSearchImmediately As Boolean = False
       Private m_sFieldValues() As String = Nothing

       Public Property StartColumn() As Integer
           Get
               StartColumn = m_StartColumn
           End Get
           Set(ByVal Value As Integer)
               m_StartColumn = Value
           End Set
       End Property
       Public Property MaxODBCResults() As Integer
           Get
               MaxODBCResults = m_MaxODBCResults
           End Get
           Set(ByVal Value As Integer)
               m_MaxODBCResults = Value
           End Set
       End Property
       Public Property VisibleColumns() As String
           Get
               VisibleColumns = m_VisibleColumns
           End Get
           Set(ByVal Value As String)
               m_VisibleColumns = Value
           End Set
       End Property
       Public Property Wildcard() As Main.enumWildcard
           Get
               Wildcard = m_WildCard
           End Get
           Set(ByVal Value As Main.enumWildcard)
               m_WildCard = Value
           End Set
       End Property
       Public Property DatabaseType() As Main.enumDatabaseType
           Get
               DatabaseType = m_DatabaseType
           End Get
           Set(ByVal Value As Main.enumDatabaseType)
               m_DatabaseType = Value
           End Set
       End Property
       Public Property SearchImmediately() As Boolean
           Get
               SearchImmediately = m_bSearchImmediately
           End Get
           Set(ByVal Value As Boolean)
               m_bSearchImmediately = Value
           End Set
       End Property
       Public Property InitialQueryVals() As String()
           Get
               InitialQueryVals = m_sFieldValues
           End Get
           Set(ByVal Value As String())
               m_sFieldValues = Value
           End Set
       End Property
       Public Property DialogCaption() As String
           Get
               DialogCaption = m_sDialogCaption
           End Get
           Set(ByVal Value As String)
               m_sDialogCaption = Value
           End Set
       End Property
       Public Property GroupBoxCaption() As String
           Get
               GroupBoxCaption = m_sGroupBoxCaption
           End Get
           Set(ByVal Value As String)
               m_sGroupBoxCaption = Value
           End Set
       End Property

	''' <summary>
	''' Returns Nothing when the connection string is empty or when an exception occurs, in each
	''' case after showing a message box.
	''' </summary>
	Public Function ShowDialog(ByVal DBConnectionString As String, ByVal TableName As String) As String()
		Dim frmSearch As New frmDBLookupSQL
		ShowDialog = Nothing
		' This check comes before m_DBConnectionString is set, so an empty string leaves the
		' earlier connection string and any open connection as they were.
		If DBConnectionString = "" Then
			MessageBox.Show(My.Resources.clsDBLookupODBC_lng.EmptyConnectionString, m_sDialogCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
			Exit Function
		End If
		m_DBConnectionString = DBConnectionString
		Try
			' Len of an unset (Nothing) caption is 0, so unset captions get the defaults. The
			' defaults are written into the fields, so they stay for later calls; a second call
			' with another TableName keeps the group caption formatted with the first table name.
			If Len(m_sDialogCaption) = 0 Then
                   m_sDialogCaption = My.Resources.clsDBLookupODBC_lng.DefaultCaption
			End If
			If Len(m_sGroupBoxCaption) = 0 Then
                   m_sGroupBoxCaption = String.Format(My.Resources.clsDBLookupODBC_lng.DefaultGroupCaption, TableName)
			End If

			frmSearch.Caption = m_sDialogCaption
			frmSearch.CaptionGroupBox = m_sGroupBoxCaption
			frmSearch.TableName = TableName
			' FieldValues is set only when initial values were given, so otherwise the form keeps
			' its own value.
			If m_sFieldValues IsNot Nothing Then
				frmSearch.FieldValues = m_sFieldValues
			End If
			frmSearch.SearchImmediately = m_bSearchImmediately
			frmSearch.MaxResults = m_MaxODBCResults
			frmSearch.VisibleColumns = m_VisibleColumns
			frmSearch.StartColumn = m_StartColumn
			frmSearch.Wildcard = m_WildCard
			frmSearch.DatabaseType = m_DatabaseType
               ' The form receives this object, so it can reach the Friend members DBConnection
               ' and IsConnected.
               ShowDialog = frmSearch.ShowSearchDialog(Me)

           Catch exc As Exception
               MessageBox.Show(exc.Message, m_sDialogCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
           End Try
       End Function

       Public Sub CloseConnection()
           ' Only an open connection is closed and released; a connection object that is not open
           ' stays referenced until GetDatabaseConnection replaces it.
           If Me.m_DBConnection IsNot Nothing AndAlso Me.m_DBConnection.State = ADODB.ObjectStateEnum.adStateOpen Then
               Me.m_DBConnection.Close()
               m_DBConnection = Nothing
           End If
           ' Cleared in every case, even when there was no connection to close.
           m_bIsConnected = False
       End Sub

       Friend ReadOnly Property IsConnected() As Boolean
           Get
               IsConnected = m_bIsConnected
           End Get
       End Property

       Friend ReadOnly Property DBConnection() As ADODB.Connection
           Get
               ' Example: a first dialog with string A opens a connection; a later dialog with A
               ' reuses it; a dialog with B closes it and opens a new one with B.
               If m_DBConnection Is Nothing OrElse m_CurrentDBConnectionString <> m_DBConnectionString Then
                   GetDatabaseConnection()
                   ' GetDatabaseConnection leaves m_DBConnection at Nothing when opening fails, so
                   ' this flag records whether the open worked.
                   If m_DBConnection Is Nothing Then
                       m_bIsConnected = False
                   Else
                       m_bIsConnected = True
                   End If
               End If
               ' Can be Nothing when opening failed; callers must check for that or read
               ' IsConnected.
               DBConnection = Me.m_DBConnection
           End Get
       End Property


       Private Sub GetDatabaseConnection()
           Try
               Me.CloseConnection()
               m_DBConnection = New ADODB.Connection
               m_DBConnection.ConnectionString = m_DBConnectionString
               ' Recorded before Open; after a failed open the next access still retries, because
               ' m_DBConnection is Nothing and not because the strings differ.
               m_CurrentDBConnectionString = m_DBConnectionString
               m_DBConnection.Open()
           Catch exc As Exception
               ' The exception is swallowed without a message; failure shows up only as a Nothing
               ' connection.
               m_DBConnection = Nothing
           End Try
       End Sub

   End Class
