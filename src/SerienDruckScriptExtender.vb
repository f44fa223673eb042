' Exposes helpers to print scripts: reading a column of the current DataRow, the application data
' path, barcode and QR code images, a room-area attribute from the database, and a view snapshot
' taken through the plug-in manager. Row must be assigned before Field can return data, and the
' shared m_ds must be set before GetAttributeByRKVID can query; every instance shares that data
' source. Failures in the field, image and attribute helpers are swallowed and turned into an
' empty string or Nothing, while GetBitmap has no handler and lets exceptions through.
Imports System.Drawing
Imports TORTERIO.PlugInLib
Imports System.Data
Imports System.XML
Imports TORTERIO.XMLStructure
Imports TORTERIO.Windows.Forms.Controls
Imports TORTERIO.XMLStructure.XMLDocument
Imports TORTERIO.PrintDocHandler
Imports TORTERIO.BLL.Common
Imports System.Threading


''' <summary>object to expose functionalities for text printing</summary>
''' <remarks></remarks>
Public Class SerienDruckScriptExtender

    Dim m_DataRow As DataRow
    ''' <summary>
    ''' Shared across all instances and assigned from outside; while it is unset,
    ''' GetAttributeByRKVID returns Nothing.
    ''' </summary>
    Public Shared m_ds As TORTERIO.XMLStructure.TORTERIODataSource

    ''' <summary>Actual Datarow to manipulate by script.</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Row() As DataRow
        Get
            Return m_DataRow
        End Get
        Set(ByVal value As DataRow)
            m_DataRow = value
        End Set
    End Property

    ''' <summary>Reading the value of a specific Column from actual row.</summary>
    ''' <param name="ColumnName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Field(ByVal ColumnName As String) As String
        Try
            ' Returns empty text when there is no row, no table or no such column, and on any
            ' error. Concatenating with an empty string turns the cell into text, so a DBNull cell
            ' also gives empty text.
            If m_DataRow IsNot Nothing AndAlso m_DataRow.Table IsNot Nothing AndAlso m_DataRow.Table.Columns.Contains(ColumnName) Then
                Return m_DataRow(ColumnName) & ""
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function


    Public ReadOnly Property AppDataPath As String
        Get
            Return PlugInManager.AppDataPath
        End Get
    End Property

    ''' <summary>
    ''' Zooms the plug-in view to the given element, updates and refreshes it, and returns the
    ''' plug-in's bitmap. Before each following step the message queue is pumped 22 times around a
    ''' pause, so the view can redraw first; the call blocks for at least 650 ms in total.
    ''' </summary>
    Public Function GetBitmap(RKVID As String) As System.Drawing.Image
        PlugInManager.Instance.ZoomOnElement(Nothing, RKVID, Nothing, Nothing)

        Dim cnt As Integer = 0
        Application.DoEvents()
        Thread.Sleep(350)
        For cnt = 0 To 20
            Application.DoEvents()
        Next

        PlugInManager.Instance.UpdateView()


        Application.DoEvents()
        Thread.Sleep(150)

        For cnt = 0 To 20
            Application.DoEvents()
        Next

        PlugInManager.Instance.RefreshDWFView()

        Application.DoEvents()
        Thread.Sleep(150)

        For cnt = 0 To 20
            Application.DoEvents()
        Next


        Return PlugInManager.Instance.GetBitmap


    End Function
    ''' <summary>Barcode as Image.</summary>
    ''' <param name="code"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBarCode(ByVal code As String) As Image
        Try
            ' An empty code yields Nothing without calling the Code39 generator; errors from the
            ' generator also yield Nothing.
            If code <> String.Empty Then
                Return TORTERIO.Barcode.Code39.GetImage(code)
            End If
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    ''' <summary>QRCode as Image.</summary>
    ''' <param name="code"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetQRCode(ByVal code As String) As Image
        Try

            ' Error correction level L is the lowest level; each module is drawn 5 pixels wide
            ' with a two-module quiet zone, black on white.
            Dim qrEncoder As New Gma.QrCodeNet.Encoding.QrEncoder(Gma.QrCodeNet.Encoding.ErrorCorrectionLevel.L)
            Dim qrCode As Gma.QrCodeNet.Encoding.QrCode = qrEncoder.Encode(code)


            Dim moduleSize As Integer = 5
            Dim renderer As New Gma.QrCodeNet.Encoding.Windows.Render.GraphicsRenderer(New Gma.QrCodeNet.Encoding.Windows.Render.FixedModuleSize(moduleSize, Gma.QrCodeNet.Encoding.Windows.Render.QuietZoneModules.Two), System.Drawing.Brushes.Black, System.Drawing.Brushes.White)
            Dim size As Gma.QrCodeNet.Encoding.Windows.Render.DrawingSize = renderer.SizeCalculator.GetSize(qrCode.Matrix.Width)
            ' The bitmap is square, and its side is the code width the renderer computes from the
            ' matrix width, module size and quiet zone.
            Dim bmp As New Bitmap(size.CodeWidth, size.CodeWidth)
            Using g As Graphics = Graphics.FromImage(bmp)
                renderer.Draw(g, qrCode.Matrix, Point.Empty)
            End Using

            Return bmp
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>Reading the Attribute Value of a specific Roomarea identified by a given RKV ID.</summary>
    ''' <param name="RKVID">RKV ID of roomarea</param>
    ''' <param name="AttributeName">Name of attribute to be readout</param>
    ''' <returns>String representation of attribute value if successfull o/w Nothing</returns>
    ''' <remarks></remarks>
    Public Function GetAttributeByRKVID(ByVal RKVID As String, ByVal AttributeName As String) As String
        Try
            ' Single quotes in both arguments are doubled so they stay inside the SQL string
            ' literals, and a Nothing argument becomes an empty string; only rows whose end_date
            ' is null are considered.
            Dim sqlStat As String = "select rkv.GetAttValue(attributes,'" & If(AttributeName, String.Empty).Replace("'", "''") & "') as Wert from t_items_area" & vbNewLine
            sqlStat &= "where end_date Is null" & vbNewLine
            sqlStat &= "and rkv_id ='" & If(RKVID, String.Empty).Replace("'", "''") & "'" & vbNewLine
            Dim tab As DataTable = m_ds.RunQuery(sqlStat)
            ' Only the first matching row is read; no row or any error gives Nothing, and a DBNull
            ' value gives empty text through ToString.
            If tab.Rows.Count > 0 Then
                Return tab.Rows(0)("wert").ToString
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        Return Nothing
    End Function


End Class
