' Shared add-in state: the Inventor application, the ribbon panel and its id, and a button list,
' plus a lookup from a type to its class GUID.
Imports Inventor

Module AddinGlobal
	#Region "Inventor application and AddIn Guids"
	Public g_inventorApplication As Application
	
	Public InventorApp As Application
	Public RibbonPanel As RibbonPanel
	Public RibbonPanelId As String
	Public ButtonList As List(Of InventorButton) = New List(Of InventorButton)
	
	''' <summary>
	''' Returns Guid.Empty when given Nothing, so callers get a value instead of an exception.
	''' </summary>
	Public Function GetAddinClassId(ByVal AddinType As Type) As Guid
		Dim appGuid As Guid
		
		If AddinType Is Nothing Then
			appGuid = Guid.Empty
		Else
			appGuid = AddinType.GUID
		End If
		
		Return appGuid
	End Function
	#End Region
	
End Module
