' Example host: does the host's part for the add-in on the stand-in of stubs/, and no more.
' Usage: Example.exe X Y, the point on the sheet that is clicked for the QR symbol.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Inventor

Module Program
    Const SummarySet As String = "{F29F85E0-4FF9-1068-AB91-08002B27B3D9}"
    Const DesignTrackingSet As String = "{32853F0F-3444-11D1-9E93-0060B03C1CA6}"
    Const UserDefinedSet As String = "{D5CDD505-2E9C-101B-9397-08002B2CF9AE}"

    Sub Main(ByVal args() As String)
        ' Open a drawing: one sheet with one base view of a model.
        Dim app As New Inventor.Application
        Dim model As New Document(DocumentTypeEnum.kPartDocumentObject)
        model.PropertySets.Item(SummarySet).Item("Title").Value = "Bracket"
        model.PropertySets.Item(DesignTrackingSet).Item("Part Number").Value = "BR-100"
        Dim drawing As New DrawingDocument
        drawing.PropertySets.Item(SummarySet).Item("Author").Value = "J. Doe"
        drawing.PropertySets.Item(DesignTrackingSet).Item("Project").Value = "Workshop"
        drawing.ActiveSheet.DrawingViews.AddBaseView(model)
        app.Documents.Open(drawing)

        ' Load the add-in the way its manifest names it.
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim manifest As XElement = XElement.Load(Path.Combine(folder, "CreateQrSketch.addin"))
        Dim classId As New Guid(manifest.Element("ClassId").Value)
        Dim addinAssembly As Assembly = Assembly.LoadFrom(Path.Combine(folder, manifest.Element("Assembly").Value))
        Dim addin As ApplicationAddInServer = Activator.CreateInstance(addinAssembly.GetTypes().First(Function(t) t.GUID = classId))
        addin.Activate(New ApplicationAddInSite With {.Application = app}, True)

        Dim tools As RibbonTab = app.UserInterfaceManager.Ribbons.Item("Drawing").RibbonTabs.Item("id_TabTools")
        For Each panel As RibbonPanel In tools.RibbonPanels
            For Each control As CommandControl In panel.CommandControls
                Console.WriteLine("Drawing > Tools > {0} panel: button {1}", panel.DisplayName, control.ControlDefinition.DisplayName)
            Next
        Next

        ' The user presses the button and clicks the sheet; the dialog is open until it is closed.
        tools.RibbonPanels(1).CommandControls(1).ControlDefinition.Execute()
        app.CommandManager.ClickSheet(Double.Parse(args(0), CultureInfo.InvariantCulture), Double.Parse(args(1), CultureInfo.InvariantCulture))

        For Each symbol As SketchedSymbol In drawing.ActiveSheet.SketchedSymbols
            Dim image As System.Drawing.Bitmap = symbol.Definition.Sketch.SketchImages(1).Image
            Console.WriteLine("Sketched symbol {0} at ({1}, {2}), static: {3}, image {4} x {5} pixels",
                              symbol.Name, symbol.Position.X, symbol.Position.Y, symbol.Static, image.Width, image.Height)
        Next
        For Each prop As [Property] In drawing.PropertySets.Item(UserDefinedSet)
            Console.WriteLine("Drawing property {0}: {1}", prop.Name, prop.Value)
        Next

        ' A later session: the ribbon saved before finds the button that the add-in makes again.
        app.Restart()
        addin.Activate(New ApplicationAddInSite With {.Application = app}, False)
        Console.WriteLine("Later session: Drawing > Tools > {0} panel: button {1}", tools.RibbonPanels(1).DisplayName, tools.RibbonPanels(1).CommandControls(1).ControlDefinition.DisplayName)
    End Sub
End Module
