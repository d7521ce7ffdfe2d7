' Keeps the sMasterGridToolBar being designed, typed, in xToolBar, then lets the iToolBarDesigner
' base initialize it.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI.Design.WebControls


Public Class sMasterGridToolBarDesigner
	Inherits iToolBarDesigner

	Dim xToolBar As sMasterGridToolBar

	Private Sub GeneratedCodeBegin()
	End Sub
	Public Overrides Sub Initialize(ByVal component As IComponent)
		' DirectCast throws InvalidCastException for any other component type, so the base is
		' never reached.
		Me.xToolBar = DirectCast(component, sMasterGridToolBar)
		MyBase.Initialize(component)

	End Sub


End Class
