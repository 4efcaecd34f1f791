' Replacement for the QR encoder library that src/InvForm.vb imports (Gma.QrCodeNet.Encoding),
' which no registry here serves. It holds only the members the add-in calls and hands the
' encoding itself on to the Net.Codecrete.QrCodeGenerator package.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports Codecrete = Net.Codecrete.QrCodeGenerator

Public Enum ErrorCorrectionLevel
    L
    M
    Q
    H
End Enum

''' <summary>The dark (True) and light modules of a QR code, without its quiet zone.</summary>
Public Class BitMatrix
    Private ReadOnly code As Codecrete.QrCode

    Friend Sub New(ByVal code As Codecrete.QrCode)
        Me.code = code
    End Sub

    Public ReadOnly Property Width As Integer
        Get
            Return code.Size
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal x As Integer, ByVal y As Integer) As Boolean
        Get
            Return code.GetModule(x, y)
        End Get
    End Property
End Class

Public Class QrCode
    Public Property Matrix As BitMatrix
End Class

Public Class QrEncoder
    Private ReadOnly level As Codecrete.QrCode.Ecc

    Public Sub New(ByVal errorCorrectionLevel As ErrorCorrectionLevel)
        level = {Codecrete.QrCode.Ecc.Low, Codecrete.QrCode.Ecc.Medium, Codecrete.QrCode.Ecc.Quartile, Codecrete.QrCode.Ecc.High}(errorCorrectionLevel)
    End Sub

    Public Function Encode(ByVal content As String) As QrCode
        Return New QrCode With {.Matrix = New BitMatrix(Codecrete.QrCode.EncodeText(content, level))}
    End Function
End Class

Namespace Windows.Render
    Public Enum QuietZoneModules
        ''' <summary>
        ''' Only Two is defined here, while the library's enum also offers other quiet zone widths.
        ''' </summary>
        Two = 2
    End Enum

    Public Class FixedModuleSize
        Public ReadOnly ModuleSize As Integer
        Public ReadOnly QuietZone As QuietZoneModules

        Public Sub New(ByVal moduleSize As Integer, ByVal quietZone As QuietZoneModules)
            Me.ModuleSize = moduleSize
            Me.QuietZone = quietZone
        End Sub
    End Class

    Public Class GraphicsRenderer
        Private ReadOnly size As FixedModuleSize
        Private ReadOnly darkBrush As Brush
        Private ReadOnly lightBrush As Brush

        Public Sub New(ByVal size As FixedModuleSize, ByVal darkBrush As Brush, ByVal lightBrush As Brush)
            Me.size = size
            Me.darkBrush = darkBrush
            Me.lightBrush = lightBrush
        End Sub

        ''' <summary>Draws each module as a square of ModuleSize pixels inside the quiet zone.</summary>
        Public Sub WriteToStream(ByVal matrix As BitMatrix, ByVal format As ImageFormat, ByVal stream As Stream)
            Dim pixels As Integer = (matrix.Width + 2 * size.QuietZone) * size.ModuleSize
            Using image As New Bitmap(pixels, pixels), g As Graphics = Graphics.FromImage(image)
                g.FillRectangle(lightBrush, 0, 0, pixels, pixels)
                For y As Integer = 0 To matrix.Width - 1
                    For x As Integer = 0 To matrix.Width - 1
                        If matrix(x, y) Then
                            g.FillRectangle(darkBrush, (x + size.QuietZone) * size.ModuleSize, (y + size.QuietZone) * size.ModuleSize, size.ModuleSize, size.ModuleSize)
                        End If
                    Next
                Next
                image.Save(stream, format)
            End Using
        End Sub
    End Class
End Namespace
