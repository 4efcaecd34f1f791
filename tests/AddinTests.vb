Imports System.Reflection
Imports System.Windows.Forms
Imports Forms = System.Windows.Forms
Imports Inventor
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Each job of the add-in, driven as the host and the user drive it.</summary>
Public Class AddinTests
    ''' <summary>
    ''' Internal names of two of the stub's property sets; the user-defined one starts with no
    ''' properties, so whatever a test finds there was added by the test or by the add-in.
    ''' </summary>
    Const SummarySet As String = "{F29F85E0-4FF9-1068-AB91-08002B27B3D9}"
    Const UserDefinedSet As String = "{D5CDD505-2E9C-101B-9397-08002B2CF9AE}"

    ''' <summary>
    ''' A new QRsketchSymbol is made for each call and activated on app; firstTime False stands for
    ''' a later session, and returning app lets calls be chained.
    ''' </summary>
    Private Shared Function Activated(ByVal app As Inventor.Application, Optional ByVal firstTime As Boolean = True) As Inventor.Application
        Call New QRsketchSymbol().Activate(New ApplicationAddInSite With {.Application = app}, firstTime)
        Return app
    End Function

    ''' <summary>A host with a drawing open, holding a base view of a model unless withView is False.</summary>
    Private Shared Function Drawing(Optional ByVal withView As Boolean = True) As Inventor.Application
        Dim app As New Inventor.Application
        Dim model As New Document(DocumentTypeEnum.kPartDocumentObject)
        ' The Title set here and the Author set below are the values the Apply test reads back.
        model.PropertySets.Item(SummarySet).Item("Title").Value = "Bracket"
        Dim drawingDoc As New DrawingDocument
        drawingDoc.PropertySets.Item(SummarySet).Item("Author").Value = "J. Doe"
        If withView Then drawingDoc.ActiveSheet.DrawingViews.AddBaseView(model)
        app.Documents.Open(drawingDoc)
        ' The add-in is activated only once the drawing is open.
        Return Activated(app)
    End Function

    Private Shared Function Panels(ByVal app As Inventor.Application) As RibbonPanels
        ' The panels the add-in adds to the Drawing ribbon's tools tab; the list is empty when no
        ' panel was added.
        Return app.UserInterfaceManager.Ribbons.Item("Drawing").RibbonTabs.Item("id_TabTools").RibbonPanels
    End Function

    ''' <summary>
    ''' Presses the add-in's button and clicks the sheet at (10, 5); once the dialog is open, runs
    ''' act in it and closes it. Returns the texts of the message boxes shown, each closed at once.
    ''' </summary>
    Private Shared Function UseDialog(ByVal app As Inventor.Application, ByVal act As Action(Of InvForm)) As List(Of String)
        Dim messages As New List(Of String)
        Dim failure As Exception = Nothing
        Dim boxClosed As Boolean = False
        ' Both are Windows Forms timers, whose ticks run on this thread from the message loop of
        ' whichever modal dialog or message box is open, because Execute and ClickSheet do not
        ' return while the dialog is shown.
        Dim boxes As New Timer With {.Interval = 50}
        Dim dialog As New Timer With {.Interval = 50}
        AddHandler boxes.Tick, Sub()
                                   ' Every open form other than InvForm counts as a message box;
                                   ' ToList copies the list first, because closing a form removes
                                   ' it from OpenForms during the loop.
                                   For Each box As Form In Forms.Application.OpenForms.Cast(Of Form).Where(Function(f) Not TypeOf f Is InvForm).ToList()
                                       Dim text As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                       ' The text comes from a private msgbox_text field when the
                                       ' form's type has one, and from the caption otherwise.
                                       messages.Add(If(text Is Nothing, box.Text, CStr(text.GetValue(box))))
                                       box.Close()
                                       boxClosed = True
                                   Next
                               End Sub
        AddHandler dialog.Tick, Sub()
                                    Dim form As InvForm = Forms.Application.OpenForms.OfType(Of InvForm).FirstOrDefault(Function(f) f.Visible)
                                    ' Waits while a message box is open and a tick after one is closed, so
                                    ' that the dialog's Load has ended.
                                    If form Is Nothing OrElse Forms.Application.OpenForms.Count > 1 OrElse boxClosed Then
                                        boxClosed = False
                                        Return
                                    End If
                                    ' Stopping the timer first keeps act to a single run, even
                                    ' when act shows message boxes whose loops keep the timers
                                    ' ticking.
                                    dialog.Stop()
                                    ' An exception from act is kept and rethrown after ClickSheet
                                    ' returns, so a failed Assert fails the test without leaving
                                    ' the dialog open; form.Close still runs.
                                    Try
                                        act(form)
                                    Catch ex As Exception
                                        failure = ex
                                    End Try
                                    form.Close()
                                End Sub
        boxes.Start()
        dialog.Start()
        ' Presses the add-in's first button; the click at (10, 5) is the point the tests check on
        ' clsGetPoint.pnt and on the placed symbol.
        Panels(app)(1).CommandControls(1).ControlDefinition.Execute()
        app.CommandManager.ClickSheet(10, 5)
        ' The timers are disposed so that no tick from this call reaches a later test.
        boxes.Dispose()
        dialog.Dispose()
        If failure IsNot Nothing Then Throw failure
        Return messages
    End Function

    <Fact>
    Public Sub ActivatePutsThePanelOnTheDrawingToolsTabOnlyOnTheFirstLoadOfTheRibbon()
        Dim app As Inventor.Application = Drawing()
        Dim panel As RibbonPanel = Panels(app)(1)
        Assert.Equal("QR-Symbol", panel.DisplayName)
        Assert.Equal("QR-Symbol", panel.CommandControls(1).ControlDefinition.DisplayName)
        ' In a later session the saved button finds the add-in's new definition by its name.
        app.Restart()
        Activated(app, firstTime:=False)
        Assert.Equal("QR-Symbol", panel.CommandControls(1).ControlDefinition.DisplayName)

        ' A fresh host activated with firstTime False gets no panel, and neither does a host in
        ' the classic interface on its first load.
        Assert.Equal(0, Panels(Activated(New Inventor.Application, firstTime:=False)).Count)
        Dim classic As New Inventor.Application
        classic.UserInterfaceManager.InterfaceStyle = InterfaceStyleEnum.kClassicInterface
        Assert.Equal(0, Panels(Activated(classic)).Count)
    End Sub

    <Fact>
    Public Sub TheButtonAndAClickOnTheSheetOpenTheDialogAtThatPoint()
        Dim opened As Boolean = False
        ' opened is set only if a visible InvForm appeared and act ran.
        UseDialog(Drawing(), Sub(form) opened = True)
        Assert.True(opened)
        ' pnt is shared, so it holds the last click of any test; this test clicked at (10, 5) just
        ' before.
        Assert.Equal({10.0, 5.0}, {clsGetPoint.pnt.X, clsGetPoint.pnt.Y})
    End Sub

    <Fact>
    Public Sub TheDialogOffersTwoPropertyTypesOnlyForAnActiveDrawing()
        Dim types As New List(Of Object)
        ' No message box is shown, and the type list is read while the dialog is open.
        Assert.Empty(UseDialog(Drawing(), Sub(form) types.AddRange(form.TypeInput.Items.Cast(Of Object))))
        Assert.Equal({"Model Properties", "Drawing Properties"}, types)

        ' Otherwise the dialog closes, so no Ok reaches a document that is not a drawing.
        Assert.Equal({"No Drawing document open."}, PressOk(Activated(New Inventor.Application), "text", "QR1"))
        Dim partApp As New Inventor.Application
        partApp.Documents.Open(New Document(DocumentTypeEnum.kPartDocumentObject))
        Assert.Equal({"Need to have an Drawing document active"}, PressOk(Activated(partApp), "text", "QR1"))
    End Sub

    <Fact>
    Public Sub TheDrawingListOffersQrCodeOnlyWhenTheDrawingHasIt()
        Dim app As Inventor.Application = Drawing()
        Dim lists As New List(Of List(Of Object))
        ' Selects a property type and records a copy of the property list it shows; lists gets the
        ' drawing list, then the drawing list again once QR-Code exists, then the model list.
        Dim listFor = Sub(form As InvForm, type As String)
                          form.TypeInput.SelectedItem = type
                          lists.Add(form.PropertyInput.Items.Cast(Of Object).ToList())
                      End Sub
        UseDialog(app, Sub(form) listFor(form, "Drawing Properties"))
        ' A QR-Code property goes into the drawing's user-defined set between the two dialogs.
        app.ActiveDocument.PropertySets.Item(UserDefinedSet).Add("earlier", "QR-Code")
        UseDialog(app, Sub(form)
                           listFor(form, "Drawing Properties")
                           listFor(form, "Model Properties")
                       End Sub)
        ' 18 matches the 6, 2 and 10 names the stub puts into its first three property sets, the
        ' user-defined set still being empty at this point.
        Assert.Equal(18, lists(0).Count)
        Assert.DoesNotContain("QR-Code", lists(0))
        ' QR-Code comes first and the rest of the list is unchanged; the model's list equals the
        ' drawing's first list, since the model has no QR-Code.
        Assert.Equal("QR-Code", lists(1)(0))
        Assert.Equal(lists(0), lists(1).Skip(1).ToList())
        Assert.Equal(lists(0), lists(2))
    End Sub

    <Fact>
    Public Sub ApplyAppendsTheValueFromTheDrawingOrTheModelOfTheFirstView()
        Dim text As String = Nothing
        ' Selects a type and a property, presses Apply and records the text box afterwards.
        Dim applied = Sub(form As InvForm, type As String, name As String)
                          form.TypeInput.SelectedItem = type
                          form.PropertyInput.SelectedItem = name
                          form.ApplyProp.PerformClick()
                          text = form.QrCodeInput.Text
                      End Sub
        Assert.Empty(UseDialog(Drawing(), Sub(form)
                                              form.QrCodeInput.Text = "By "
                                              applied(form, "Drawing Properties", "Author")
                                              applied(form, "Model Properties", "Title")
                                          End Sub))
        ' Each Apply appends its value with no separator, so the text is "By " followed by the
        ' drawing's Author and then the model's Title.
        Assert.Equal("By J. DoeBracket", text)

        ' Without a base view there is no model to read, and with no property selected Apply
        ' refuses too; each refusal shows one message and leaves the text as it was.
        Dim refused As List(Of String) = UseDialog(Drawing(withView:=False), Sub(form)
            form.QrCodeInput.Text = "kept"
            applied(form, "Model Properties", "Title")
            applied(form, "Drawing Properties", Nothing)
        End Sub)
        Assert.Equal({"No Base views found in drawing.", "Select a property"}, refused)
        Assert.Equal("kept", text)
    End Sub

    Private Shared Function PressOk(ByVal app As Inventor.Application, ByVal text As String, ByVal name As String, Optional ByVal saveProperty As Boolean = False) As List(Of String)
        Return UseDialog(app, Sub(form)
                                  form.QrCodeInput.Text = text
                                  form.SketchName.Text = name
                                  form.SaveProperty.Checked = saveProperty
                                  form.OkButton.PerformClick()
                              End Sub)
    End Function

    <Fact>
    Public Sub OkPlacesAStaticQrSymbolAtThePickedPoint()
        Dim app As Inventor.Application = Drawing()
        Assert.Empty(PressOk(app, "Hello QR", "QR1"))
        Dim symbol As SketchedSymbol = app.ActiveDocument.ActiveSheet.SketchedSymbols(1)
        Assert.Equal("QR1", symbol.Name)
        Assert.Equal({10.0, 5.0}, {symbol.Position.X, symbol.Position.Y})
        Assert.True(symbol.Static)

        ' 21 modules and a quiet zone of 2, each module 5 pixels; the three finder patterns are dark
        ' at their corners and centres, light in their inner ring.
        Dim image As System.Drawing.Bitmap = symbol.Definition.Sketch.SketchImages(1).Image
        ' (21 + 2 * 2) * 5 = 125 pixels on each side.
        Assert.Equal({125, 125}, {image.Width, image.Height})
        ' Samples the pixel at the centre of module (x, y): the quiet zone shifts it by 2 modules
        ' and the +2 reaches the middle of a 5-pixel module, so module (0, 0) reads pixel (12,
        ' 12).
        Dim dark = Function(x As Integer, y As Integer) image.GetPixel((x + 2) * 5 + 2, (y + 2) * 5 + 2).GetBrightness() < 0.5
        ' (-2, -2) is the top left module of the quiet zone, pixel (2, 2), which must be light.
        Assert.False(dark(-2, -2))
        ' Finder patterns are 7 modules wide, so the top right and bottom left ones start at 21 -
        ' 7 = 14.
        For Each corner In {({0, 0}), ({14, 0}), ({0, 14})}
            Dim x As Integer = corner(0), y As Integer = corner(1)
            ' Offsets 0 and 6 are opposite corners of the dark outer ring, 1 lies in the light
            ' inner ring and 3 is the dark centre.
            Assert.Equal({True, False, True, True}, {dark(x, y), dark(x + 1, y + 1), dark(x + 3, y + 3), dark(x + 6, y + 6)})
        Next
    End Sub

    <Fact>
    Public Sub OkRefusesEmptyTextEmptyNameOrANameInTheDrawing()
        Dim app As Inventor.Application = Drawing()
        PressOk(app, "first", "QR1")
        ' A definition with no placed symbol shows that the name check covers definitions, not
        ' only symbols on the sheet.
        app.ActiveDocument.SketchedSymbolDefinitions.Add("Unplaced")
        Assert.Equal({"Input can't be empty."}, PressOk(app, "", "QR2"))
        Assert.Equal({"Please give Sketch Symbol a name."}, PressOk(app, "second", ""))
        Assert.Equal({"Please give Sketch Symbol a different name."}, PressOk(app, "second", "QR1"))
        Assert.Equal({"Please give Sketch Symbol a different name."}, PressOk(app, "second", "Unplaced"))
        ' Only QR1 was placed, and the definitions are QR1 and Unplaced, so no refused Ok added
        ' anything.
        Assert.Equal(1, app.ActiveDocument.ActiveSheet.SketchedSymbols.Count)
        Assert.Equal(2, app.ActiveDocument.SketchedSymbolDefinitions.Count)
    End Sub

    <Fact>
    Public Sub OkSavesTheQrCodePropertyAndUpdatesItOnTheNextSymbol()
        Dim app As Inventor.Application = Drawing()
        Dim userSet As PropertySet = app.ActiveDocument.PropertySets.Item(UserDefinedSet)
        PressOk(app, "first", "QR1")
        ' Without SaveProperty checked, Ok leaves the user-defined set empty.
        Assert.Equal(0, userSet.Count)
        PressOk(app, "second", "QR2", saveProperty:=True)
        Assert.Equal("second", userSet("QR-Code").Value)
        PressOk(app, "third", "QR3", saveProperty:=True)
        ' The third Ok overwrites the one QR-Code property rather than adding a second.
        Assert.Equal({"third"}, userSet.Select(Function(p) p.Value))
    End Sub

    <Fact>
    Public Sub CancelClosesTheDialogAndAddsNothing()
        Dim app As Inventor.Application = Drawing()
        Dim stillOpen As Boolean = True
        UseDialog(app, Sub(form)
                           form.QrCodeInput.Text = "text"
                           form.SketchName.Text = "QR1"
                           form.SaveProperty.Checked = True
                           form.Cancel.PerformClick()
                           ' Read in the same tick as the click, so Cancel has hidden the dialog
                           ' before UseDialog's own Close.
                           stillOpen = form.Visible
                       End Sub)
        Assert.False(stillOpen)
        ' Nothing is placed and, although SaveProperty was checked, no property is saved.
        Assert.Equal(0, app.ActiveDocument.ActiveSheet.SketchedSymbols.Count)
        Assert.Equal(0, app.ActiveDocument.PropertySets.Item(UserDefinedSet).Count)
    End Sub
End Class
