' Lets the user build a QR code from typed text and Inventor property values and place it on the
' active drawing sheet as a static sketched symbol. The constructor attaches to or starts Inventor
' and keeps the session in _invApp, which every handler then reads. Load keeps the form open only
' while a drawing is active. Choosing a property type fills the property list, and ApplyProp
' appends the chosen value to the text box. OK validates the name, optionally stores the text as a
' QR-Code property, renders a temporary bitmap and builds a new symbol definition from it before
' placing one instance.
Imports Inventor
Imports System.Drawing.Imaging
Imports Gma.QrCodeNet.Encoding.Windows.Render
Imports Gma.QrCodeNet.Encoding
Imports System.IO
Imports System.Windows.Forms

Public Class InvForm
    ''' <summary>
    ''' Inventor session shared by all handlers; it stays Nothing if both attaching and starting
    ''' fail, and the Load check then closes the form.
    ''' </summary>
    Private _invApp As Inventor.Application
    ''' <summary>
    ''' True only when this form launched Inventor itself rather than attaching to a session that
    ''' was already running.
    ''' </summary>
    Private _started As Boolean = False

    Public Sub New()
        InitializeComponent()

        Try
            ' Inside the add-in the running Inventor is at hand; else try to get an active session.
            _invApp = If(InventorApp, System.Runtime.InteropServices.Marshal.GetActiveObject("Inventor.Application"))

        Catch
            ' Reached when no session could be obtained; a new Inventor is started through its COM
            ' ProgID instead.
            Try
                ' If fail get the Inventor type
                Dim invAppType As System.Type =
                    System.Type.GetTypeFromProgID("Inventor.Application")

                ' Create a new instance of Inventor.
                _invApp = System.Activator.CreateInstance(invAppType)

                ' Make the Inventor session visible.
                _invApp.Visible = True

                ' Indicate that Inventor was started.
                _started = True

            Catch ex As Exception
                MsgBox(ex.ToString)
                MsgBox("Unable to get or start Inventor")
            End Try
        End Try
    End Sub

    Private Sub InvForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'check how many inventor docs are open
        If _invApp Is Nothing OrElse _invApp.Documents.Count = 0 Then
            MsgBox("No Drawing document open.")
            Close()
            Return
        End If

        'is Drawing document active
        If _invApp.ActiveDocument.DocumentType = DocumentTypeEnum.kDrawingDocumentObject Then
        Else
            MsgBox("Need to have an Drawing document active")
            Close()
            Return
        End If


        'Setup Property type input
        Dim proptype() As String = {"Model Properties", "Drawing Properties"}

        ' Items are added only after both checks pass, so the type list stays empty whenever the
        ' form is closing.
        TypeInput.Items.AddRange(proptype)
    End Sub

    Private Sub CreateSketchedSymbol(ByVal symbolname As String, ByVal bmpfilename As String)
        'Create Inventor Sketched Symbol
        Dim InvAdoc As Document = _invApp.ActiveDocument
        Dim invSketch As DrawingSketch
        Dim invSymbol As SketchedSymbol
        Dim invDef As SketchedSymbolDefinition
        Dim invGeom As TransientGeometry = _invApp.TransientGeometry

        'Create symbol
        invDef = InvAdoc.SketchedSymbolDefinitions.Add(symbolname)
        invSketch = Nothing
        ' Edit hands the definition's sketch back through its argument, so invSketch must be
        ' declared beforehand and is only usable until ExitEdit.
        invDef.Edit(invSketch)
        ' The third argument False adds an image that is not linked to the file, which lets the
        ' temporary bitmap be deleted on the next line.
        invSketch.SketchImages.Add(bmpfilename, invGeom.CreatePoint2d(0.0, 0.0), False)
        System.IO.File.Delete(bmpfilename)
        'Exit symbol edit mode.
        invDef.ExitEdit(True)

        'Add sketch symbol to sheet.
        invSymbol = InvAdoc.ActiveSheet.SketchedSymbols.Add(symbolname, invGeom.CreatePoint2d(clsGetPoint.pnt.X, clsGetPoint.pnt.Y))

        'Make static.
        invSymbol.Static = True
    End Sub

    Sub CreateQRbitmapfile(ByVal bmpfilename As String)
        ' Write to file:
        Dim code As QrCode
        Dim encoder As QrEncoder
        ' Level M is one of the four standard QR error correction levels; the payload is the whole
        ' text box content.
        encoder = New QrEncoder(ErrorCorrectionLevel.M)
        code = encoder.Encode(QrCodeInput.Text)

        ' Each module is drawn 5 pixels wide with a two-module quiet zone, so a 21-module version
        ' 1 code becomes (21 + 2 + 2) × 5 = 125 pixels square.
        Dim renderer As New GraphicsRenderer(New FixedModuleSize(5, QuietZoneModules.Two), System.Drawing.Brushes.Black, System.Drawing.Brushes.White)

        ' FileMode.Create creates or overwrites the file, and Using closes it so the bitmap is
        ' complete before CreateSketchedSymbol reads it.
        Using stream As FileStream = New FileStream(bmpfilename, FileMode.Create)
            renderer.WriteToStream(code.Matrix, ImageFormat.Bmp, stream)
        End Using
    End Sub

    Private Sub ApplyProp_Click(sender As Object, e As EventArgs) Handles ApplyProp.Click
        Dim ActiveInvDoc As Document = Nothing
        Dim oPropSet As PropertySet = Nothing
        Dim invProp As Inventor.Property

        ' SelectedItem is Nothing when the user has chosen no entry.
        Dim InputType As String = TypeInput.SelectedItem
        Dim InputProp As String = PropertyInput.SelectedItem

        Select Case InputType
            Case "Model Properties"
                ' Model values come from the document referenced by the first view on the active
                ' sheet; without a view there is no document to read.
                If _invApp.ActiveDocument.ActiveSheet.DrawingViews.Count < 1 Then
                    MsgBox("No Base views found in drawing.")
                    Return
                End If
                ActiveInvDoc = _invApp.ActiveDocument.ActiveSheet.DrawingViews(1).ReferencedDocumentDescriptor.ReferencedDocument

            Case "Drawing Properties"
                ActiveInvDoc = _invApp.ActiveDocument
        End Select

        ' Each property name selects the property set that holds it, looked up by set GUID;
        ' QR-Code is always read from the active drawing, whichever type is chosen.
        Select Case InputProp
            Case "QR-Code"
                oPropSet = _invApp.ActiveDocument.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}")

            Case "Title", "Author", "Subject", "Keywords", "Comments", "Revision Number"
                oPropSet = ActiveInvDoc.PropertySets.Item("{F29F85E0-4FF9-1068-AB91-08002B27B3D9}")

            Case "Category", "Company"
                oPropSet = ActiveInvDoc.PropertySets.Item("{D5CDD502-2E9C-101B-9397-08002B2CF9AE}")

            Case "Authority", "Description", "Designer", "Engineer", "Keywords", "Manufacturer", "Part Number", "Project", "Stock Number", "Vendor", "Catalog Web Link"
                oPropSet = ActiveInvDoc.PropertySets.Item("{32853F0F-3444-11D1-9E93-0060B03C1CA6}")

            ' Matches when no property is selected.
            Case Nothing
                MsgBox("Select a property")
                Return
            Case Else
                MsgBox("Unkown property")
                Return
        End Select

        ' The set is indexed by the display name, and AppendText adds to the existing text, so
        ' several values can be combined into one code.
        invProp = oPropSet.Item(PropertyInput.SelectedItem)
        QrCodeInput.AppendText(invProp.Value)
    End Sub

    Private Sub SaveQRproperty()
        Dim invDoc As DrawingDocument = _invApp.ActiveDocument
        Dim ActiveInvSet As Inventor.PropertySet = invDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}")
        Dim qrProp As Inventor.Property = Nothing
        Dim PropExist = True

        ' Indexing a property set with a name it lacks throws, so the exception serves as the test
        ' for absence.
        Try
            qrProp = ActiveInvSet("QR-Code")
        Catch ex As Exception
            PropExist = False
        End Try

        If PropExist Then
            qrProp.Value = QrCodeInput.Text
        Else
            ' Add takes the value first and the name second, creating the property with the
            ' current text.
            qrProp = ActiveInvSet.Add(QrCodeInput.Text, "QR-Code")
        End If
    End Sub

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        ' The bitmap goes to a .bmp path derived from a temporary file name; the empty temporary
        ' file itself is deleted at once.
        Dim TmpFile As String = System.IO.Path.GetTempFileName
        ' GetTempFileName creates an empty file to reserve a unique name; only the name is kept,
        ' and the .bmp path is not created until the bitmap is written.
        System.IO.File.Delete(TmpFile)
        Dim TmpBmpOutput As String = System.IO.Path.ChangeExtension(TmpFile, ".bmp")
        Dim invSymbolDef As SketchedSymbolDefinition
        Dim symbolName As String = SketchName.Text
        Dim invDrawDoc As DrawingDocument = _invApp.ActiveDocument

        ' In VB, comparing a String with Nothing is also true for an empty string, so both unset
        ' and empty text are rejected.
        If QrCodeInput.Text = Nothing Then
            MsgBox("Input can't be empty.")
            Return
        ElseIf symbolName = Nothing Then
            MsgBox("Please give Sketch Symbol a name.")
            Return
        End If


        'check if name of symbol is already used; each symbol on a sheet has its definition in the drawing
        For Each invSymbolDef In invDrawDoc.SketchedSymbolDefinitions
            ' Returning here leaves the drawing untouched, since the property, bitmap and symbol
            ' are created only after this check.
            If invSymbolDef.Name = symbolName Then
                MsgBox("Please give Sketch Symbol a different name.")
                Return
            End If
        Next


        'Save QRcode property in drawing?
        If SaveProperty.Checked = True Then
            ' Updates the existing QR-Code property or adds it, before the bitmap and symbol are
            ' built.
            SaveQRproperty()
        End If

        'Create QR bitmap image
        CreateQRbitmapfile(TmpBmpOutput)

        'Create Inventor SketchedSymbol
        CreateSketchedSymbol(SketchName.Text, TmpBmpOutput)

        'Close form
        Close()
    End Sub

    Private Sub TypeInput_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TypeInput.SelectedIndexChanged
        Dim selectedtype As String = TypeInput.SelectedItem

        Select Case selectedtype
            Case "Drawing Properties"
                'Empty Drawing properties
                PropertyInput.Items.Clear()

                'Check is Drawing contains QR-COde property
                Dim invCustomSet As Inventor.PropertySet = _invApp.ActiveDocument.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}")
                Dim qrprop As Inventor.Property = Nothing
                Dim qrpropExist As Boolean = True

                Try
                    ' The same absence test as in SaveQRproperty; QR-Code is listed only when the
                    ' drawing already has it, so ApplyProp can read it back.
                    qrprop = invCustomSet("QR-Code")
                Catch ex As Exception
                    qrpropExist = False
                End Try

                If qrpropExist Then
                    PropertyInput.Items.Add("QR-Code")
                End If

                'Add default drawing property to propertyInput
                Dim customPropName() As String = {"Author", "Authority", "Catalog Web Link", "Category", "Comments", "Company", "Description", "Designer", "Engineer", "Keywords", "Manufacturer", "Part Number", "Project", "Revision Number", "Stock Number", "Subject", "Title", "Vendor"}
                PropertyInput.Items.AddRange(customPropName)

            ' The model list never offers QR-Code; its other names match the drawing list.
            Case "Model Properties"
                'Empty property type
                PropertyInput.Items.Clear()
                'Add model view property's types
                Dim customPropName() As String = {"Author", "Authority", "Catalog Web Link", "Category", "Comments", "Company", "Description", "Designer", "Engineer", "Keywords", "Manufacturer", "Part Number", "Project", "Revision Number", "Stock Number", "Subject", "Title", "Vendor"}
                PropertyInput.Items.AddRange(customPropName)
        End Select

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub
End Class
