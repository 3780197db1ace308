' Stand-in for the Gma.QrCodeNet library (namespace Gma.QrCodeNet.Encoding.Windows.Render), not
' available here: only the members Cmd11_QR calls. Draws the matrix itself with System.Drawing.
Imports System.Drawing

Namespace Gma.QrCodeNet.Encoding.Windows.Render

    ''' <summary>Width of the quiet zone, in modules.</summary>
    Public Enum QuietZoneModules
        Two = 2
    End Enum

    Public Class FixedModuleSize
        Public ReadOnly Property ModuleSize As Integer
        Public ReadOnly Property QuietZoneModules As QuietZoneModules

        Public Sub New(moduleSizeInPixels As Integer, quietZone As QuietZoneModules)
            ModuleSize = moduleSizeInPixels
            QuietZoneModules = quietZone
        End Sub
    End Class

    Public Class GraphicsRenderer
        Private ReadOnly mSize As FixedModuleSize
        Private ReadOnly mDark As Brush
        Private ReadOnly mLight As Brush

        Public Sub New(size As FixedModuleSize, darkBrush As Brush, lightBrush As Brush)
            mSize = size
            mDark = darkBrush
            mLight = lightBrush
        End Sub

        ''' <summary>Draws the quiet zone in the light brush and each dark module in the dark brush,
        ''' from the top left corner of g, each module ModuleSize pixels square.</summary>
        Public Sub Draw(g As Graphics, matrix As BitMatrix)
            Dim px As Integer = mSize.ModuleSize
            Dim rand As Integer = CInt(mSize.QuietZoneModules)
            g.FillRectangle(mLight, 0, 0, (matrix.Width + 2 * rand) * px, (matrix.Height + 2 * rand) * px)
            For j As Integer = 0 To matrix.Height - 1
                For i As Integer = 0 To matrix.Width - 1
                    If matrix(i, j) Then g.FillRectangle(mDark, (rand + i) * px, (rand + j) * px, px, px)
                Next
            Next
        End Sub
    End Class

End Namespace
