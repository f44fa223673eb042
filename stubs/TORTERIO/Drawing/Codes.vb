' Stand-in for the host's Crypto.SHA1, Barcode.Code39 (hands on to ZXing.Net) and QRCode.QRCode, and for the QrCode.Net library (Gma.QrCodeNet.Encoding; encoding handed on to QRCoder).
Namespace TORTERIO.Crypto
    Public Class SHA1
        Public Shared Function SHA1Hash(value As String) As String
            Using h = System.Security.Cryptography.SHA1.Create()
                Return String.Concat(h.ComputeHash(System.Text.Encoding.UTF8.GetBytes(value)).Select(Function(b) b.ToString("x2")))
            End Using
        End Function
    End Class
End Namespace

Namespace TORTERIO.Barcode
    Public Class Code39
        Public Shared Function GetImage(code As String) As Image
            Dim w As New ZXing.BarcodeWriter With {.Format = ZXing.BarcodeFormat.CODE_39, .Options = New ZXing.Common.EncodingOptions With {.Height = 60, .Margin = 10}}
            Return w.Write(code)
        End Function
    End Class
End Namespace

Namespace TORTERIO.QRCode
    Public Class QRCode
        Public Shared Function GetQRCode(code As String, size As Integer, border As Integer) As Image
            Dim matrix = New Gma.QrCodeNet.Encoding.QrEncoder(Gma.QrCodeNet.Encoding.ErrorCorrectionLevel.M).Encode(code).Matrix
            Dim r As New Gma.QrCodeNet.Encoding.Windows.Render.GraphicsRenderer(New Gma.QrCodeNet.Encoding.Windows.Render.FixedModuleSize(Math.Max(1, size \ (matrix.Width + 2 * border)), border), Brushes.Black, Brushes.White)
            Dim w = r.SizeCalculator.GetSize(matrix.Width).CodeWidth
            Dim bmp As New Bitmap(w, w)
            Using g = Graphics.FromImage(bmp)
                r.Draw(g, matrix, Point.Empty)
            End Using
            Return bmp
        End Function
    End Class
End Namespace

Namespace Gma.QrCodeNet.Encoding
    Public Enum ErrorCorrectionLevel
        L
        M
        Q
        H
    End Enum

    Public Class BitMatrix
        Private ReadOnly m_Bits As Boolean(,)

        Public Sub New(bits As Boolean(,))
            m_Bits = bits
        End Sub

        Default Public ReadOnly Property Item(x As Integer, y As Integer) As Boolean
            Get
                Return m_Bits(x, y)
            End Get
        End Property

        Public ReadOnly Property Width As Integer
            Get
                Return m_Bits.GetLength(0)
            End Get
        End Property
    End Class

    Public Class QrCode
        Public Sub New(matrix As BitMatrix)
            Me.Matrix = matrix
        End Sub

        Public ReadOnly Property Matrix As BitMatrix
    End Class

    Public Class QrEncoder
        Private ReadOnly m_Level As ErrorCorrectionLevel

        Public Sub New(level As ErrorCorrectionLevel)
            m_Level = level
        End Sub

        ' QRCoder's matrix has a quiet zone of 4 modules on each side; the code's own modules are kept.
        Public Function Encode(content As String) As QrCode
            Using gen As New QRCoder.QRCodeGenerator, data = gen.CreateQrCode(content, CType([Enum].Parse(GetType(QRCoder.QRCodeGenerator.ECCLevel), m_Level.ToString), QRCoder.QRCodeGenerator.ECCLevel))
                Dim n = data.ModuleMatrix.Count - 8
                Dim bits(n - 1, n - 1) As Boolean
                For y = 0 To n - 1
                    For x = 0 To n - 1
                        bits(x, y) = data.ModuleMatrix(y + 4)(x + 4)
                    Next
                Next
                Return New QrCode(New BitMatrix(bits))
            End Using
        End Function
    End Class
End Namespace

Namespace Gma.QrCodeNet.Encoding.Windows.Render
    Public Enum QuietZoneModules
        Zero = 0
        Two = 2
        Four = 4
    End Enum

    Public Structure DrawingSize
        Public Sub New(moduleSize As Integer, codeWidth As Integer)
            Me.ModuleSize = moduleSize
            Me.CodeWidth = codeWidth
        End Sub

        Public ReadOnly Property ModuleSize As Integer
        Public ReadOnly Property CodeWidth As Integer
    End Structure

    Public Interface ISizeCalculation
        Function GetSize(matrixWidth As Integer) As DrawingSize
    End Interface

    Public Class FixedModuleSize
        Implements ISizeCalculation
        Private ReadOnly m_ModuleSize As Integer
        Private ReadOnly m_QuietZone As Integer

        Public Sub New(moduleSize As Integer, quietZoneModules As QuietZoneModules)
            m_ModuleSize = moduleSize
            m_QuietZone = quietZoneModules
        End Sub

        Public Function GetSize(matrixWidth As Integer) As DrawingSize Implements ISizeCalculation.GetSize
            Return New DrawingSize(m_ModuleSize, (matrixWidth + 2 * m_QuietZone) * m_ModuleSize)
        End Function
    End Class

    Public Class GraphicsRenderer
        Private ReadOnly m_Dark As Brush
        Private ReadOnly m_Light As Brush

        Public Sub New(sizeCalculator As ISizeCalculation, darkBrush As Brush, lightBrush As Brush)
            Me.SizeCalculator = sizeCalculator
            m_Dark = darkBrush
            m_Light = lightBrush
        End Sub

        Public ReadOnly Property SizeCalculator As ISizeCalculation

        Public Sub Draw(g As Graphics, matrix As BitMatrix, offset As Point)
            Dim s = SizeCalculator.GetSize(matrix.Width)
            Dim m = s.ModuleSize
            Dim q = (s.CodeWidth - matrix.Width * m) \ 2
            g.FillRectangle(m_Light, offset.X, offset.Y, s.CodeWidth, s.CodeWidth)
            For y = 0 To matrix.Width - 1
                For x = 0 To matrix.Width - 1
                    If matrix(x, y) Then g.FillRectangle(m_Dark, offset.X + q + x * m, offset.Y + q + y * m, m, m)
                Next
            Next
        End Sub
    End Class
End Namespace
