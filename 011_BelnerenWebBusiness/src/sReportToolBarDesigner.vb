' Keeps the sReportToolBar being designed, typed, in xToolBar, then lets the iToolBarDesigner base
' initialize it.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI.Design.WebControls


Public Class sReportToolBarDesigner
	Inherits iToolBarDesigner

	Dim xToolBar As sReportToolBar

	Private Sub GeneratedCodeBegin()
	End Sub
	Public Overrides Sub Initialize(ByVal component As IComponent)
		' DirectCast throws InvalidCastException for any other component type, so the base is
		' never reached.
		Me.xToolBar = DirectCast(component, sReportToolBar)
		MyBase.Initialize(component)

	End Sub


End Class
