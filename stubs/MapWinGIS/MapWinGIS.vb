' Stand-in for the MapWinGIS GIS library: the callback interface and the extents box.
' Shapefile, Grid and Image stand in beside it, one file each.
Namespace MapWinGIS
    Public Interface ICallback
        Sub Progress(ByVal KeyOfSender As String, ByVal Percent As Integer, ByVal Message As String)
        Sub [Error](ByVal KeyOfSender As String, ByVal ErrorMsg As String)
    End Interface

    Public Class Extents
        ''' <summary>
        ''' In this stub m_mMin and m_mMax are never set or returned, and no measure bounds can be
        ''' read; the library's Extents also carries mMin and mMax.
        ''' </summary>
        Private m_xMin, m_yMin, m_zMin, m_mMin, m_xMax, m_yMax, m_zMax, m_mMax As Double
        Public Sub SetBounds(ByVal xMin As Double, ByVal yMin As Double, ByVal zMin As Double, ByVal xMax As Double, ByVal yMax As Double, ByVal zMax As Double)
            m_xMin = xMin : m_yMin = yMin : m_zMin = zMin
            m_xMax = xMax : m_yMax = yMax : m_zMax = zMax
        End Sub
        Public ReadOnly Property xMin() As Double
            Get
                Return m_xMin
            End Get
        End Property
        Public ReadOnly Property yMin() As Double
            Get
                Return m_yMin
            End Get
        End Property
        Public ReadOnly Property zMin() As Double
            Get
                Return m_zMin
            End Get
        End Property
        Public ReadOnly Property xMax() As Double
            Get
                Return m_xMax
            End Get
        End Property
        Public ReadOnly Property yMax() As Double
            Get
                Return m_yMax
            End Get
        End Property
        Public ReadOnly Property zMax() As Double
            Get
                Return m_zMax
            End Get
        End Property
    End Class
End Namespace
