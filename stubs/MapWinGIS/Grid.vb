' Stand-in for MapWinGIS.Grid, GridHeader, GridColorScheme and GridColorBreak: raster grids
' stored as ESRI ASCII grids (.asc), held in memory as single-precision cells, row 0 at the top.
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Namespace MapWinGIS
    ''' <summary>
    ''' Open reads header keywords up to the first numeric token, then takes NumberCols times
    ''' NumberRows cell values in row-major order, and an xllcorner origin moves both origins by
    ''' half a cell to a centre; Save writes the same layout back. Value, the window copies and
    ''' ProjToCell all index one flat cell array as row times NumberCols plus column. Close drops
    ''' that array, after which Value gives nodata and Save and the window copies return False.
    ''' </summary>
    Public Enum GridDataType
        FloatDataType
    End Enum

    Public Enum GridFileType
        UseExtension
    End Enum

    Public Class GridHeader
        Public Property NumberCols As Integer
        Public Property NumberRows As Integer
        Public Property dX As Double = 1
        Public Property dY As Double = 1
        Public Property XllCenter As Double
        Public Property YllCenter As Double
        Public Property NodataValue As Double = -9999
        Public Property Projection As String = ""
        Public Property Notes As String = ""
    End Class

    Public Class GridColorBreak
        Public Property LowValue As Double
        Public Property HighValue As Double
        Public Property LowColor As UInteger
        Public Property HighColor As UInteger
        Public Property Caption As String = ""
    End Class

    Public Class GridColorScheme
        Private ReadOnly m_Breaks As New List(Of GridColorBreak)
        Public Sub InsertBreak(ByVal BrkInfo As GridColorBreak)
            m_Breaks.Add(BrkInfo)
        End Sub
        Public ReadOnly Property NumBreaks() As Integer
            Get
                Return m_Breaks.Count
            End Get
        End Property
        Public ReadOnly Property Break(ByVal Index As Integer) As GridColorBreak
            Get
                Return m_Breaks(Index)
            End Get
        End Property
    End Class

    Public Class Grid
        Private m_Filename As String = ""
        Private m_Header As New GridHeader
        Private m_Cells() As Single

        ''' <summary>
        ''' MapWinGIS.Grid reads several raster formats, chosen by FileType or the extension; here
        ''' FileType, DataType and InRam are ignored and every file is parsed as an ESRI ASCII grid.
        ''' </summary>
        Public Function Open(ByVal Filename As String, Optional ByVal DataType As GridDataType = GridDataType.FloatDataType, Optional ByVal InRam As Boolean = True, Optional ByVal FileType As GridFileType = GridFileType.UseExtension, Optional ByVal cBack As ICallback = Nothing) As Boolean
            If Not IO.File.Exists(Filename) Then Return False
            Dim t() As String = IO.File.ReadAllText(Filename).Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Dim h As New GridHeader, i As Integer = 0, corner As Boolean = False, d As Double
            Do While i + 1 < t.Length AndAlso Not Double.TryParse(t(i), NumberStyles.Float, CultureInfo.InvariantCulture, d)
                Dim v As Double = Double.Parse(t(i + 1), CultureInfo.InvariantCulture)
                Select Case t(i).ToLowerInvariant()
                    Case "ncols" : h.NumberCols = CInt(v)
                    Case "nrows" : h.NumberRows = CInt(v)
                    Case "xllcenter" : h.XllCenter = v
                    Case "xllcorner" : h.XllCenter = v : corner = True
                    Case "yllcenter", "yllcorner" : h.YllCenter = v
                    Case "cellsize" : h.dX = v : h.dY = v
                    Case "dx" : h.dX = v
                    Case "dy" : h.dY = v
                    Case "nodata_value" : h.NodataValue = v
                End Select
                i += 2
            Loop
            If corner Then h.XllCenter += h.dX / 2 : h.YllCenter += h.dY / 2
            Dim n As Integer = h.NumberCols * h.NumberRows
            If n <= 0 OrElse t.Length - i < n Then Return False
            ReDim m_Cells(n - 1)
            For k As Integer = 0 To n - 1
                m_Cells(k) = Single.Parse(t(i + k), NumberStyles.Float, CultureInfo.InvariantCulture)
                If cBack IsNot Nothing AndAlso k Mod h.NumberCols = 0 Then cBack.Progress("", CInt(100L * k \ n), "Reading grid")
            Next
            m_Header = h
            m_Filename = Filename
            Return True
        End Function

        Public Function CreateNew(ByVal Filename As String, ByVal Header As GridHeader, ByVal DataType As GridDataType, ByVal InitialValue As Object, Optional ByVal InRam As Boolean = True, Optional ByVal FileType As GridFileType = GridFileType.UseExtension, Optional ByVal cBack As ICallback = Nothing) As Boolean
            m_Header = New GridHeader With {.NumberCols = Header.NumberCols, .NumberRows = Header.NumberRows, .dX = Header.dX, .dY = Header.dY,
                .XllCenter = Header.XllCenter, .YllCenter = Header.YllCenter, .NodataValue = Header.NodataValue, .Projection = Header.Projection, .Notes = Header.Notes}
            ReDim m_Cells(Header.NumberCols * Header.NumberRows - 1)
            For k As Integer = 0 To m_Cells.Length - 1
                m_Cells(k) = CSng(InitialValue)
            Next
            m_Filename = Filename
            Return True
        End Function

        ''' <summary>
        ''' MapWinGIS.Grid picks the output format from GridFileType or the file extension, but this
        ''' always writes an ESRI ASCII grid whatever the name, with a single cellsize line only
        ''' when dX equals dY.
        ''' </summary>
        Public Function Save(Optional ByVal Filename As String = "", Optional ByVal GridFileType As GridFileType = GridFileType.UseExtension, Optional ByVal cBack As ICallback = Nothing) As Boolean
            If m_Cells Is Nothing Then Return False
            If Filename = "" Then Filename = m_Filename
            Dim h As GridHeader = m_Header, inv As CultureInfo = CultureInfo.InvariantCulture
            Using w As New IO.StreamWriter(Filename)
                w.WriteLine("ncols " & h.NumberCols)
                w.WriteLine("nrows " & h.NumberRows)
                w.WriteLine("xllcenter " & h.XllCenter.ToString("R", inv))
                w.WriteLine("yllcenter " & h.YllCenter.ToString("R", inv))
                If h.dX = h.dY Then
                    w.WriteLine("cellsize " & h.dX.ToString("R", inv))
                Else
                    w.WriteLine("dx " & h.dX.ToString("R", inv))
                    w.WriteLine("dy " & h.dY.ToString("R", inv))
                End If
                w.WriteLine("NODATA_value " & h.NodataValue.ToString("R", inv))
                For r As Integer = 0 To h.NumberRows - 1
                    Dim row(h.NumberCols - 1) As String
                    For c As Integer = 0 To h.NumberCols - 1
                        row(c) = m_Cells(r * h.NumberCols + c).ToString("R", inv)
                    Next
                    w.WriteLine(String.Join(" ", row))
                Next
            End Using
            m_Filename = Filename
            Return True
        End Function

        Public Function Close() As Boolean
            m_Cells = Nothing
            Return True
        End Function

        Public ReadOnly Property Filename() As String
            Get
                Return m_Filename
            End Get
        End Property

        Public ReadOnly Property Header() As GridHeader
            Get
                Return m_Header
            End Get
        End Property

        ''' <summary>The largest cell value that is not nodata (nodata when there is none).</summary>
        Public ReadOnly Property Maximum() As Double
            Get
                Return Extreme(1)
            End Get
        End Property

        ''' <summary>The smallest cell value that is not nodata (nodata when there is none).</summary>
        Public ReadOnly Property Minimum() As Double
            Get
                Return Extreme(-1)
            End Get
        End Property

        Private Function Extreme(ByVal Sign As Integer) As Double
            Dim m As Double = m_Header.NodataValue
            For Each v As Single In If(m_Cells, New Single() {})
                ' Cells are singles, so nodata is compared as one (-3.3 as a double is no single).
                If v <> CSng(m_Header.NodataValue) AndAlso (m = m_Header.NodataValue OrElse Sign * (v - m) > 0) Then m = v
            Next
            Return m
        End Function

        ''' <summary>The box covered by the cells, from the outer edges of the border cells.</summary>
        Public ReadOnly Property Extents() As Extents
            Get
                Dim h As GridHeader = m_Header, e As New Extents
                e.SetBounds(h.XllCenter - h.dX / 2, h.YllCenter - h.dY / 2, 0, h.XllCenter + (h.NumberCols - 0.5) * h.dX, h.YllCenter + (h.NumberRows - 0.5) * h.dY, 0)
                Return e
            End Get
        End Property

        ''' <summary>The cell value, or the nodata value outside the grid.</summary>
        Public ReadOnly Property Value(ByVal Column As Integer, ByVal Row As Integer) As Double
            Get
                If m_Cells Is Nothing OrElse Column < 0 OrElse Row < 0 OrElse Column >= m_Header.NumberCols OrElse Row >= m_Header.NumberRows Then Return m_Header.NodataValue
                Return m_Cells(Row * m_Header.NumberCols + Column)
            End Get
        End Property

        Public Sub ProjToCell(ByVal x As Double, ByVal y As Double, <Out()> ByRef Column As Integer, <Out()> ByRef Row As Integer)
            Column = CInt(Math.Floor((x - m_Header.XllCenter) / m_Header.dX + 0.5))
            Row = m_Header.NumberRows - 1 - CInt(Math.Floor((y - m_Header.YllCenter) / m_Header.dY + 0.5))
        End Sub

        ''' <summary>Copies the window's cells, row by row, into the block that starts at Vals.</summary>
        Public Function GetFloatWindow(ByVal StartRow As Integer, ByVal EndRow As Integer, ByVal StartCol As Integer, ByVal EndCol As Integer, ByRef Vals As Single) As Boolean
            Return Window(StartRow, EndRow, StartCol, EndCol, Vals, False)
        End Function

        ''' <summary>Copies the block that starts at Vals, row by row, into the window's cells.</summary>
        Public Function PutFloatWindow(ByVal StartRow As Integer, ByVal EndRow As Integer, ByVal StartCol As Integer, ByVal EndCol As Integer, ByRef Vals As Single) As Boolean
            Return Window(StartRow, EndRow, StartCol, EndCol, Vals, True)
        End Function

        Private Function Window(ByVal r0 As Integer, ByVal r1 As Integer, ByVal c0 As Integer, ByVal c1 As Integer, ByRef Vals As Single, ByVal Put As Boolean) As Boolean
            If m_Cells Is Nothing OrElse r0 < 0 OrElse c0 < 0 OrElse r1 >= m_Header.NumberRows OrElse c1 >= m_Header.NumberCols Then Return False
            Dim k As Integer = 0
            For r As Integer = r0 To r1
                For c As Integer = c0 To c1
                    If Put Then
                        m_Cells(r * m_Header.NumberCols + c) = Unsafe.Add(Vals, k)
                    Else
                        Unsafe.Add(Vals, k) = m_Cells(r * m_Header.NumberCols + c)
                    End If
                    k += 1
                Next
            Next
            Return True
        End Function
    End Class
End Namespace
