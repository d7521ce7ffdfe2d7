' Keeps the sDetailGridToolBar being designed, typed, in xToolBar, then lets the iToolBarDesigner
' base initialize it.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI.Design.WebControls


''' <summary>
''' The Designer attribute names this same class as its own designer.
''' </summary>
<Designer(GetType(sDetailGridToolBarDesigner))> _
Public Class sDetailGridToolBarDesigner
	Inherits iToolBarDesigner

	Dim xToolBar As sDetailGridToolBar

	Private Sub GeneratedCodeBegin()
	End Sub
	Public Overrides Sub Initialize(ByVal component As IComponent)
		' DirectCast throws InvalidCastException for any other component type, so the base is
		' never reached.
		Me.xToolBar = DirectCast(component, sDetailGridToolBar)
		MyBase.Initialize(component)

	End Sub


End Class
