' Stand-in for the Gma.QrCodeNet library (namespace Gma.QrCodeNet.Encoding), not available here:
' only the members Cmd11_QR calls. The encoding itself is done by the QRCoder package.
Imports QRCoder

Namespace Gma.QrCodeNet.Encoding

    Public Enum ErrorCorrectionLevel
        M
    End Enum

    ''' <summary>The modules of a QR code without quiet zone; True is a dark module.</summary>
    Public Class BitMatrix
        Private ReadOnly mModule As Boolean(,)

        Friend Sub New(m As Boolean(,))
            mModule = m
        End Sub

        Public ReadOnly Property Width As Integer
            Get
                Return mModule.GetLength(0)
            End Get
        End Property

        Public ReadOnly Property Height As Integer
            Get
                Return mModule.GetLength(1)
            End Get
        End Property

        ''' <summary>Module in column i, row j.</summary>
        Default Public ReadOnly Property Item(i As Integer, j As Integer) As Boolean
            Get
                Return mModule(i, j)
            End Get
        End Property
    End Class

    Public Class QrCode
        Public ReadOnly Property Matrix As BitMatrix

        Friend Sub New(m As BitMatrix)
            Matrix = m
        End Sub
    End Class

    Public Class QrEncoder
        Private ReadOnly mLevel As ErrorCorrectionLevel

        Public Sub New(level As ErrorCorrectionLevel)
            mLevel = level
        End Sub

        ''' <summary>Encodes the text as UTF-8 bytes (no ECI header, as EPC codes expect).</summary>
        Public Function Encode(content As String) As QrCode
            Dim ecc = DirectCast([Enum].Parse(GetType(QRCodeGenerator.ECCLevel), mLevel.ToString()), QRCodeGenerator.ECCLevel)
            Using gen As New QRCodeGenerator, data = gen.CreateQrCode(content, ecc, forceUtf8:=True)
                ' QRCoder's ModuleMatrix carries a quiet zone around the symbol: cut it off.
                Dim size As Integer = 17 + 4 * data.Version
                Dim rand As Integer = (data.ModuleMatrix.Count - size) \ 2
                Dim m(size - 1, size - 1) As Boolean
                For j As Integer = 0 To size - 1
                    For i As Integer = 0 To size - 1
                        m(i, j) = data.ModuleMatrix(rand + j)(rand + i)
                    Next
                Next
                Return New QrCode(New BitMatrix(m))
            End Using
        End Function
    End Class

End Namespace
