Imports Inventor

''' <summary>
''' A button of the add-in: makes the host's button definition, keeps how the button is shown,
''' and runs Execute when the host executes the definition.
''' </summary>
Public Class InventorButton
	Public WithEvents ButtonDef As ButtonDefinition
	Public Execute As Action
	Public DisplayBigIcon As Boolean
	Public DisplayText As Boolean
	Public InsertBeforeTarget As Boolean
	
	Public Sub New(ByVal displayName As String, ByVal internalName As String, ByVal description As String, ByVal tooltip As String, _
	               ByVal standardIcon As System.Drawing.Icon, ByVal largeIcon As System.Drawing.Icon, _
	               ByVal commandType As CommandTypesEnum, ByVal buttonDisplay As ButtonDisplayEnum)
		' The definition belongs to this add-in through its class id; the icons go to the host as they are.
		ButtonDef = InventorApp.CommandManager.ControlDefinitions.AddButtonDefinition(displayName, internalName, commandType, _
		            GetAddinClassId(GetType(QRsketchSymbol)).ToString("B"), description, tooltip, standardIcon, largeIcon, buttonDisplay)
		ButtonList.Add(Me)
	End Sub
	
	Public Sub SetBehavior(ByVal displayBigIcon As Boolean, ByVal displayText As Boolean, ByVal insertBeforeTarget As Boolean)
		Me.DisplayBigIcon = displayBigIcon
		Me.DisplayText = displayText
		Me.InsertBeforeTarget = insertBeforeTarget
	End Sub
	
	Private Sub ButtonDef_OnExecute(ByVal Context As NameValueMap) Handles ButtonDef.OnExecute
		Execute.Invoke()
	End Sub
End Class
