Option Strict Off
Option Explicit On

Imports Galtarix.Cascade.XDoc
''' <summary>
''' This is a COM wrapper with no state of its own. Both captions live on
''' Galtarix.Validation.LocatorAlternatives and are shared by all instances.
''' </summary>
<ComClass(LocatorAlternatives.ClassId, LocatorAlternatives.InterfaceId)> Public Class LocatorAlternatives

       Public Const ClassId As String = "5E641A89-2F7D-413e-B09D-E011C26D3274"
       Public Const InterfaceId As String = "0298A61D-E26F-436a-8A61-55C9FA1E77DD"

       ' Define DialogCaption
       Public Property DialogCaption() As String
		Get
			DialogCaption = Galtarix.Validation.LocatorAlternatives.DialogCaption
		End Get
		Set(ByVal value As String)
			Galtarix.Validation.LocatorAlternatives.DialogCaption = value
		End Set
	End Property

       ' Define GroupBoxCaption
       Public Property GroupBoxCaption() As String
		Get
			GroupBoxCaption = Galtarix.Validation.LocatorAlternatives.GroupBoxCaption
		End Get
		Set(ByVal value As String)
			Galtarix.Validation.LocatorAlternatives.GroupBoxCaption = value
		End Set
	End Property

       ' Call validation dialog
       <System.CLSCompliant(False)> _
       Public Function ShowDialog(ByVal LocatorField As CscXDocField) As Integer
           ' The captions are read back through the properties, so the dialog uses the values
           ' last set by any instance.
           ShowDialog = Galtarix.Validation.LocatorAlternatives.ShowDialog(LocatorField, DialogCaption, GroupBoxCaption)
       End Function

End Class
