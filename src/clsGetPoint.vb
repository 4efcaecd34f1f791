Imports Inventor

''' <summary>
''' Picks a point on the sheet: starts the host's interaction events, keeps the position of the
''' click in pnt, stops them and then runs the given action.
''' </summary>
Public Class clsGetPoint
	Public Shared pnt As Point2d
	
	Private ReadOnly interaction As InteractionEvents
	Private WithEvents mouse As MouseEvents
	Private ReadOnly picked As Action
	
	Public Sub New(ByVal picked As Action)
		Me.picked = picked
		interaction = InventorApp.CommandManager.CreateInteractionEvents()
		mouse = interaction.MouseEvents
		interaction.Start()
	End Sub
	
	Private Sub mouse_OnMouseClick(ByVal Button As MouseButtonEnum, ByVal ShiftKeys As ShiftStateEnum, ByVal ModelPosition As Point, ByVal ViewPosition As Point2d, ByVal View As View) Handles mouse.OnMouseClick
		pnt = InventorApp.TransientGeometry.CreatePoint2d(ModelPosition.X, ModelPosition.Y)
		interaction.Stop()
		picked.Invoke()
	End Sub
End Class
