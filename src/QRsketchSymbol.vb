Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Inventor

#Region "ApplicationAddInServer"
''' <summary>
''' This Guid is what Type.GUID returns for this class, so GetAddinClassId reads it from here.
''' </summary>
<Guid("04c704e8-3634-4237-8b3c-04e9811c3e8c")> _
Public Class QRsketchSymbol
	Implements Inventor.ApplicationAddInServer
	
#Region "ApplicationAddInServer Members"
	Public Sub Activate(ByVal siteObj As Inventor.ApplicationAddInSite, ByVal loaded1stTime As Boolean) Implements Inventor.ApplicationAddInServer.Activate
		' This method is called by Inventor when it loads the addin.
		' The AddInSiteObject provides access to the Inventor Application object.
		' The FirstTime flag indicates if the addin is loaded for the first time.
		'
		InventorApp = siteObj.Application
		Try
			' Initialize AddIn members.
			GetAddinClassId(Me.GetType())
			
			' Create the symbol button
			Dim commandButton1 As InventorButton
			
			' The resource name must match the embedded icon exactly; if the stream is absent, the
			' constructor fails and the Catch below reports it.
			Dim largePic1 As System.Drawing.Icon = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("dalvara.ico"))
			
			' The internal name is the same on each load, so a ribbon saved in an earlier session finds the button.
			commandButton1 = New InventorButton("QR-Symbol", _
			                                    "QRsketchSymbol.Button_" & GetAddinClassId(Me.GetType()).ToString(), _
			                                    "Create a QR sketch symbol in a drawing.", _
			                                    "Create a QR sketch symbol in a drawing.", _
			                                    largePic1, largePic1, _
			                                    CommandTypesEnum.kShapeEditCmdType, ButtonDisplayEnum.kNoTextWithIcon)
			
			commandButton1.SetBehavior(True,True,True)
			commandButton1.Execute = new Action(AddressOf ButtonActions.Button1_Execute)

			' Set the user interface.
			' If this is the first time being loaded then add the
			' tools to the UI.
			' UI elements do not need to be added if the addin was
			' already loaded because they were saved as part of
			' the document.
			'
			If loaded1stTime Then
				' Get a pointer to the UI Manager.
				Dim uiMgr As UserInterfaceManager = InventorApp.UserInterfaceManager
				
				' Only the ribbon interface gets the panel and button.
				If uiMgr.InterfaceStyle = InterfaceStyleEnum.kRibbonInterface Then
					
					Dim ddRibbon As Ribbon
					Dim controls As Inventor.CommandControls
			
					ddRibbon = uiMgr.Ribbons.Item("Drawing")
					Dim ddRibbonTab As RibbonTab = ddRibbon.RibbonTabs.Item("id_TabTools")
					' The panel keeps a fixed client id, while its internal name gets a new Guid
					' on each load.
					RibbonPanelId = "{606b903a-5f4a-4f02-ae64-5a503b45882f}"
					' Add a new panel to the Drawing Tools tab
					RibbonPanel = ddRibbonTab.RibbonPanels.Add("QR-Symbol", _
					                                           "QRsketchSymbol.RibbonPanel_" + System.Guid.NewGuid().ToString(), _
					                                           RibbonPanelId,String.Empty,True) 
					controls = RibbonPanel.CommandControls
					controls.AddButton(commandButton1.ButtonDef, commandButton1.DisplayBigIcon, commandButton1.DisplayText,"", commandButton1.InsertBeforeTarget)
				End If
			End If
			
		Catch ex As Exception
			' Any failure during activation is shown to the user rather than passed back to
			' Inventor.
			MessageBox.Show(ex.ToString())
		End Try
	End Sub
	
	Public Sub Deactivate() Implements Inventor.ApplicationAddInServer.Deactivate
		' Release the button definition COM objects.
		For Each CommandButton As InventorButton In ButtonList
			If CommandButton.ButtonDef IsNot Nothing Then
				' FinalReleaseComObject drops every reference held through the wrapper, so these
				' objects must not be used after this point.
				Marshal.FinalReleaseComObject(CommandButton.ButtonDef)
			End If
		Next
		
		If Not RibbonPanel Is Nothing Then
			' Release the ribbon panel COM object
			Marshal.FinalReleaseComObject(RibbonPanel)
		End If
		
		'Release the InventorApplication COM object
		If Not InventorApp Is Nothing Then
			' Released after the button definitions and panel that were obtained through it.
			Marshal.FinalReleaseComObject(InventorApp)
		End If
	End Sub
	
	Public Sub ExecuteCommand(ByVal commandID As Integer) Implements Inventor.ApplicationAddInServer.ExecuteCommand
		' Note:this method is now obsolete, you should use the 
		' ControlDefinition functionality for implementing commands.
	End Sub
	
	Public ReadOnly Property Automation() As Object Implements Inventor.ApplicationAddInServer.Automation
		Get
			' This property is provided to expose the API for this add-in.
			' This property can be used by other add-ins to access
			' the functionality of this add-in via this add-in's API.
			' Exposing the Inventor API via this object is the responsibility of the add-in developer.
			' Typically a class is defined that exposes the entire API of the add-in.
			' The QRsketchSymbol class is one place the automation interface
			' could be implemented.
			Return Nothing
		End Get
	End Property
	#End Region
	
End Class
#End Region
