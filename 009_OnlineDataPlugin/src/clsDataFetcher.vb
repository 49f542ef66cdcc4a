Imports System.Xml

''' <summary>
''' Fetches the data of one WFS, ArcXML feature or WCS layer in the background into a temp file that
''' is shown as the item's hidden layer, under its legend layer (a 1x1 placeholder bitmap). A feature
''' layer's bounding box is fetched in 2 by 2 tiles, first those that met the view or a selection most
''' often; after each tile the features so far (each kept once) are written to a new shapefile that
''' takes the place of the previous one. A coverage is fetched whole, as an ASCII grid.
''' </summary>
Public Class clsDataFetcher
    ''' <summary>
    ''' Namespace URI that featureMember, gml:id, the geometry elements and their coordinates are
    ''' looked up under in WFS replies.
    ''' </summary>
    Private Const GML As String = "http://www.opengis.net/gml"
    ''' <summary>The state of the fetching, as frmOnlineDataStatus shows it.</summary>
    Public Status As String = "Waiting"
    Private m_MainPlugin As clsODPMWInterface
    ''' <summary>
    ''' The item being fetched: its catalog item gives the service, type and bounding box, and its
    ''' map layer gets the results.
    ''' </summary>
    Private m_Item As clsLoadedItem
    Private m_Thread As Threading.Thread
    ''' <summary>
    ''' Set by Halt from another thread and read by Fetch between steps; Halt never stops a request
    ''' already under way.
    ''' </summary>
    Private m_Halted As Boolean
    ''' <summary>
    ''' Tiles still to fetch, locked because the map's thread raises priorities while Fetch takes
    ''' tiles off.
    ''' </summary>
    Private m_Tiles As New List(Of Tile)
    ''' <summary>
    ''' Captured once, in StartFetchThread, as the map's request size; FetchCoverage uses its width
    ''' as the grid's column count.
    ''' </summary>
    Private m_Size As Size
    Private m_SRS As String
    ''' <summary>
    ''' Every feature kept so far, across all tiles; each new shapefile is written from all of them,
    ''' not only the newest tile.
    ''' </summary>
    Private m_Features As New List(Of Feature)
    ''' <summary>
    ''' Keys of the kept features, so a feature that two tiles both return is kept once.
    ''' </summary>
    Private m_Keys As New HashSet(Of String)

    ''' <summary>
    ''' Box is minx, miny, maxx, maxy; Priority counts the extents the box has met.
    ''' </summary>
    Private Class Tile
        Public Box() As Double
        Public Priority As Integer
    End Class

    ''' <summary>
    ''' Parts holds lists of x, y pairs; a point feature uses only the first pair of its first part.
    ''' </summary>
    Private Class Feature
        Public Key As String
        Public Type As MapWinGIS.ShpfileType
        Public Parts As New List(Of List(Of Double()))
        Public Attributes As New List(Of KeyValuePair(Of String, String))
    End Class

    Public Sub New(ByVal MainPlugin As clsODPMWInterface, ByVal Item As clsLoadedItem)
        m_MainPlugin = MainPlugin
        m_Item = Item
    End Sub

    ''' <summary>Puts the item's legend layer on the map and starts fetching its data.</summary>
    Public Sub StartFetchThread()
        ' -1 means the item has no map layer yet, so the placeholder layer is added first.
        If m_Item.mwLayerHandle = -1 Then clsScreenBasedFetcher.AddPlaceholderLayer(m_MainPlugin, m_Item)
        m_MainPlugin.m_MapWin.Layers.Item(m_Item.mwLayerHandle).Visible = m_Item.StartVisible
        m_Size = m_MainPlugin.GetRQSize()
        m_SRS = clsScreenBasedFetcher.PreferredSRS(m_MainPlugin, m_Item.CatalogItem)
        Dim bb As Extents = m_Item.CatalogItem.BoundingBox
        ' Without a bounding box the current view is the only tile, and a coverage is fetched as
        ' one tile. Otherwise the box is quartered.
        If bb Is Nothing Then
            Dim v As MapWinGIS.Extents = m_MainPlugin.m_MapWin.View.Extents
            m_Tiles.Add(New Tile With {.Box = {v.xMin, v.yMin, v.xMax, v.yMax}})
        ElseIf m_Item.CatalogItem.DataType = OnlineDataType.OGCWCS Then
            m_Tiles.Add(New Tile With {.Box = {bb.MinX, bb.MinY, bb.MaxX, bb.MaxY}})
        Else
            ' Example: box x 0..10, y 0..20 gives w = 5 and h = 10, so the first tile {0,1} is {0,
            ' 10, 5, 20}. The tiles go top-left, top-right, bottom-left, bottom-right.
            Dim w As Double = (bb.MaxX - bb.MinX) / 2, h As Double = (bb.MaxY - bb.MinY) / 2
            For Each t() As Integer In {New Integer() {0, 1}, New Integer() {1, 1}, New Integer() {0, 0}, New Integer() {1, 0}}
                m_Tiles.Add(New Tile With {.Box = {bb.MinX + t(0) * w, bb.MinY + t(1) * h, bb.MinX + (t(0) + 1) * w, bb.MinY + (t(1) + 1) * h}})
            Next
        End If
        ' Tiles meeting the current view start at priority 1; the others stay at 0.
        IncreasePrioritiesByInteractingExtents(m_MainPlugin.m_MapWin.View.Extents)
        ' A background thread does not keep the host's process alive when it closes.
        m_Thread = New Threading.Thread(AddressOf Fetch) With {.IsBackground = True}
        m_Thread.Start()
    End Sub

    ''' <summary>Stops the fetching after the request under way; Reason becomes the status.</summary>
    Public Sub Halt(ByVal Reason As String)
        m_Halted = True
        Status = Reason
    End Sub

    ''' <summary>The tiles still to fetch that meet ext come earlier.</summary>
    Public Sub IncreasePrioritiesByInteractingExtents(ByVal ext As MapWinGIS.Extents)
        SyncLock m_Tiles
            For Each t As Tile In m_Tiles
                ' Boxes overlap unless one lies wholly left, right, above or below the other;
                ' touching edges count. Example: tile {0,0,5,10} and view xMin 5 meet.
                If t.Box(0) <= ext.xMax AndAlso t.Box(2) >= ext.xMin AndAlso t.Box(1) <= ext.yMax AndAlso t.Box(3) >= ext.yMin Then t.Priority += 1
            Next
        End SyncLock
    End Sub

    Private Sub Fetch()
        ' total is taken before any tile is removed, so the status counts against the starting
        ' number of tiles.
        Dim total As Integer = m_Tiles.Count, done As Integer = 0
        Try
            Do Until m_Halted
                Dim t As Tile
                SyncLock m_Tiles
                    If m_Tiles.Count = 0 Then Exit Do
                    ' OrderByDescending is stable, so among equal priorities the tile earlier in
                    ' the list, in quartering order, is taken.
                    t = m_Tiles.OrderByDescending(Function(x) x.Priority).First()
                    m_Tiles.Remove(t)
                End SyncLock
                done += 1
                Status = "Fetching " & done & " of " & total
                Dim file As String = If(m_Item.CatalogItem.DataType = OnlineDataType.OGCWCS, FetchCoverage(t.Box), FetchFeatures(t.Box))
                ' A reply that arrives after Halt is not put on the map.
                If m_Halted Then Exit Do
                m_Item.NewestTempFile = file
                ' Layers may only change on the form's thread. The check is repeated there,
                ' because the item may be halted or removed while the call waits.
                m_MainPlugin.m_MWForm.Invoke(New Action(Sub()
                                                            If Not m_Halted AndAlso m_MainPlugin.m_MapWin.Layers.IsValidHandle(m_Item.mwLayerHandle) Then clsScreenBasedFetcher.ReplaceHiddenLayers(m_MainPlugin, m_Item, file)
                                                        End Sub))
            Loop
            ' When halted, the reason Halt gave stays as the status.
            If Not m_Halted Then Status = If(m_Item.CatalogItem.DataType = OnlineDataType.OGCWCS, "Loaded", "Loaded: " & m_Features.Count & " features")
        Catch ex As Exception
            ' Any failure ends the whole fetch; the tiles not yet taken are never fetched.
            Status = "Error: " & ex.Message
            clsSafeInvokeHandler.Invoke(m_MainPlugin.form_ErrorLog, "Add", New Object() {ex})
        End Try
    End Sub

    Private Function Link() As String
        Return m_Item.CatalogItem.ResourceLink & If(m_Item.CatalogItem.ResourceLink.Contains("?"), "&", "?")
    End Function

    Private Shared Function BoxText(ByVal Box() As Double, ByVal Separator As String) As String
        ' "R" with the invariant culture gives round-trip numbers with "." decimals, e.g. {0, 0.5,
        ' 10, 20} joined by "," is "0,0.5,10,20".
        Return String.Join(Separator, Box.Select(Function(d) d.ToString("R", Globalization.CultureInfo.InvariantCulture)))
    End Function

    ''' <summary>The coverage of the box, about as many cells across as the map has pixels, in a temp ASCII grid.</summary>
    Private Function FetchCoverage(ByVal Box() As Double) As String
        ' Rows follow the box's aspect ratio: width 800 and a box 10 wide, 5 tall give 400 rows;
        ' never fewer than 1.
        Dim h As Integer = Math.Max(1, CInt(m_Size.Width * (Box(3) - Box(1)) / (Box(2) - Box(0))))
        Dim text As String = m_MainPlugin.Comm.DownloadFileTextNoPrg(Link() & "SERVICE=WCS&VERSION=1.0.0&REQUEST=GetCoverage&COVERAGE=" & Uri.EscapeDataString(m_Item.CatalogItem.Name) & _
            "&CRS=" & m_SRS & "&BBOX=" & BoxText(Box, ",") & "&WIDTH=" & m_Size.Width & "&HEIGHT=" & h & "&FORMAT=ArcGrid")
        ' An ASCII grid never starts with "<", so such a reply is taken as an XML error report.
        If text.TrimStart().StartsWith("<") Then Throw New Exception("Error Returned by Server: " & text)
        Dim file As String = clsODPMWInterface.GetTempFile() & ".asc"
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    ''' <summary>Adds the features of the box (all when Box is Nothing) to those fetched and writes them all to a temp shapefile.</summary>
    Private Function FetchFeatures(ByVal Box() As Double) As String
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        If m_Item.CatalogItem.DataType = OnlineDataType.OGCWFS Then
            doc.LoadXml(m_MainPlugin.Comm.DownloadFileTextNoPrg(Link() & "SERVICE=WFS&VERSION=1.0.0&REQUEST=GetFeature&TYPENAME=" & Uri.EscapeDataString(m_Item.CatalogItem.Name) & "&BBOX=" & BoxText(Box, ",")))
            ' A root element such as ServiceExceptionReport means the server refused the request.
            If doc.DocumentElement.LocalName.Contains("Exception") Then Throw New Exception("Error Returned by Server: " & doc.OuterXml)
            For Each member As XmlElement In doc.GetElementsByTagName("featureMember", GML)
                ' The first child element of featureMember is the feature itself; its children are
                ' its properties.
                Dim fe As XmlElement = member.ChildNodes.OfType(Of XmlElement).First()
                ' Either id may be missing; the key joins whatever of the fid attribute and gml:id
                ' is present.
                Dim f As New Feature With {.Key = fe.GetAttribute("fid") & fe.GetAttribute("id", GML)}
                For Each prop As XmlElement In fe.ChildNodes.OfType(Of XmlElement)
                    ' A property holding an element in the GML namespace is the geometry; any
                    ' other property becomes a text attribute named by its local name.
                    Dim geom As XmlElement = prop.ChildNodes.OfType(Of XmlElement).FirstOrDefault(Function(e) e.NamespaceURI = GML)
                    If geom Is Nothing Then
                        f.Attributes.Add(New KeyValuePair(Of String, String)(prop.LocalName, prop.InnerText))
                    Else
                        ReadGml(geom, f)
                    End If
                Next
                ' With no id, the feature's whole XML is the key, so it counts as a duplicate only
                ' when identical.
                If f.Key = "" Then f.Key = fe.OuterXml
                Keep(f)
            Next
        Else
            ' POSTs an ArcXML GET_FEATURES request for the layer ArcXMLFeatID, asking for features
            ' whose area meets the box.
            doc.LoadXml(m_MainPlugin.Comm.ExecuteUrlTextNoPrg(m_Item.CatalogItem.ResourceLink, "<?xml version=""1.0"" encoding=""UTF-8""?><ARCXML version=""1.1""><REQUEST><GET_FEATURES outputmode=""xml"" geometry=""true""><LAYER id=""" & _
                m_Item.CatalogItem.ArcXMLFeatID.ToString & """/><SPATIALQUERY subfields=""#ALL#""><SPATIALFILTER relation=""area_intersection"">" & _
                String.Format("<ENVELOPE minx=""{0}"" miny=""{1}"" maxx=""{2}"" maxy=""{3}""/>", BoxText(Box, " ").Split(" "c)) & "</SPATIALFILTER></SPATIALQUERY></GET_FEATURES></REQUEST></ARCXML>", True))
            ' An ERROR element anywhere in the reply aborts, with its text as the message.
            If doc.GetElementsByTagName("ERROR").Count > 0 Then Throw New Exception("Error Returned by Server: " & doc.GetElementsByTagName("ERROR")(0).InnerText)
            For Each fe As XmlElement In doc.GetElementsByTagName("FEATURE")
                Dim f As New Feature With {.Key = fe.OuterXml}
                ' Attribute names beginning with "#" are left out of the feature's attributes.
                For Each a As XmlAttribute In fe("FIELDS").Attributes
                    If Not a.Name.StartsWith("#") Then f.Attributes.Add(New KeyValuePair(Of String, String)(a.Name, a.Value))
                Next
                ' The first child other than FIELDS is the geometry; a feature without one is
                ' skipped.
                Dim geom As XmlElement = fe.ChildNodes.OfType(Of XmlElement).FirstOrDefault(Function(e) e.Name <> "FIELDS")
                If geom Is Nothing Then Continue For
                ' POLYGON and POLYLINE map to themselves; any other geometry name becomes a
                ' multipoint.
                f.Type = If(geom.Name = "POLYGON", MapWinGIS.ShpfileType.SHP_POLYGON, If(geom.Name = "POLYLINE", MapWinGIS.ShpfileType.SHP_POLYLINE, MapWinGIS.ShpfileType.SHP_MULTIPOINT))
                For Each c As XmlElement In geom.GetElementsByTagName("COORDS")
                    ' Each COORDS holds ";"-separated pairs, e.g. "1 2;3 4" gives the part
                    ' {1,2},{3,4}.
                    f.Parts.Add(c.InnerText.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(p) Numbers(p)).ToList())
                Next
                Keep(f)
            Next
        End If
        Return WriteShapefile()
    End Function

    Private Sub Keep(ByVal f As Feature)
        ' A feature without parts is dropped. HashSet.Add returns False for a key already seen, so
        ' a repeat is dropped too.
        If f.Parts.Count > 0 AndAlso m_Keys.Add(f.Key) Then m_Features.Add(f)
    End Sub

    Private Shared Function Numbers(ByVal Text As String) As Double()
        ' Splits on spaces, commas, tabs and line breaks, so GML tuples "1,2 3,4" give {1, 2, 3,
        ' 4}.
        Return Text.Split(New Char() {" "c, ","c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(v) Double.Parse(v, Globalization.CultureInfo.InvariantCulture)).ToArray()
    End Function

    ''' <summary>Reads a GML geometry (points, lines or polygons, single or multiple) into the feature's type and parts.</summary>
    Private Shared Sub ReadGml(ByVal geom As XmlElement, ByVal f As Feature)
        Dim part As String = "Point"
        f.Type = MapWinGIS.ShpfileType.SHP_POINT
        ' Polygon and line are tested before "Multi", so MultiPolygon and MultiLineString keep
        ' their area and line types; only other Multi names become multipoints.
        If geom.LocalName.Contains("Polygon") OrElse geom.LocalName.Contains("Surface") Then
            part = "LinearRing" : f.Type = MapWinGIS.ShpfileType.SHP_POLYGON
        ElseIf geom.LocalName.Contains("Line") OrElse geom.LocalName.Contains("Curve") Then
            part = "LineString" : f.Type = MapWinGIS.ShpfileType.SHP_POLYLINE
        ElseIf geom.LocalName.StartsWith("Multi") Then
            f.Type = MapWinGIS.ShpfileType.SHP_MULTIPOINT
        End If
        ' A geometry that is itself the part, e.g. a lone Point or LineString, is read directly.
        ' Otherwise its descendant Point, LineString or LinearRing elements are read.
        Dim elements As IEnumerable(Of XmlElement) = If(geom.LocalName = part, {geom}, geom.GetElementsByTagName(part, GML).OfType(Of XmlElement))
        For Each e As XmlElement In elements
            ' GML 2 coordinates are read first; without them, the GML 3 pos and posList texts are
            ' joined.
            Dim c As XmlNodeList = e.GetElementsByTagName("coordinates", GML)
            Dim nums() As Double
            If c.Count > 0 Then
                nums = Numbers(c(0).InnerText)
            Else
                nums = Numbers(String.Join(" ", e.GetElementsByTagName("*").OfType(Of XmlElement).Where(Function(p) p.LocalName = "pos" OrElse p.LocalName = "posList").Select(Function(p) p.InnerText)))
            End If
            ' Numbers pair up as x, y; with an odd count the last number is dropped, e.g.
            ' {1,2,3,4,5} gives two pairs.
            f.Parts.Add(Enumerable.Range(0, nums.Length \ 2).Select(Function(i) New Double() {nums(2 * i), nums(2 * i + 1)}).ToList())
        Next
    End Sub

    ''' <summary>
    ''' Writes the features of the first one's type to a temp shapefile, with their attributes as text
    ''' fields (cut to the options' MAXFIELDVALUELENGTH) unless the item loads without attributes.
    ''' </summary>
    Private Function WriteShapefile() As String
        Dim file As String = clsODPMWInterface.GetTempFile() & ".shp"
        ' An empty result still gives a valid, empty point shapefile.
        Dim type As MapWinGIS.ShpfileType = If(m_Features.Count = 0, MapWinGIS.ShpfileType.SHP_POINT, m_Features(0).Type)
        Dim maxLen As Integer = m_MainPlugin.ConfigOpts.MAXFIELDVALUELENGTH
        Dim sf As New MapWinGIS.Shapefile
        sf.CreateNew(file, type)
        Dim names As New List(Of String)
        ' Field order is the order in which names first appear; cell indexes rely on it.
        If m_Item.DataLoadOpt <> DataLoadOption.OptimalProcessNoAttribs Then names = m_Features.SelectMany(Function(f) f.Attributes.Select(Function(a) a.Key)).Distinct().ToList()
        For Each name As String In names
            ' The longest value of the attribute sets the width, or 1 when no feature has a value.
            Dim width As Integer = m_Features.SelectMany(Function(f) f.Attributes.Where(Function(a) a.Key = name).Select(Function(a) a.Value.Length)).DefaultIfEmpty(1).Max()
            ' Names are cut to 10 characters, the dBASE limit. Width stays within 1 and the lesser
            ' of maxLen and 254; e.g. longest 300 and maxLen 255 give 254.
            Dim fld As New MapWinGIS.Field With {.Name = Left(name, 10), .Type = MapWinGIS.FieldType.STRING_FIELD, .Width = Math.Max(1, Math.Min(width, Math.Min(maxLen, 254)))}
            sf.EditInsertField(fld, sf.NumFields)
        Next
        ' Features of another type than the first stay in m_Features but are left out of the file.
        For Each f As Feature In m_Features.Where(Function(x) x.Type = type)
            Dim shp As New MapWinGIS.Shape
            shp.Create(type)
            For Each p As List(Of Double()) In f.Parts
                ' Each polygon or polyline part starts at the current point count. A multipoint
                ' puts all points in one part.
                If type = MapWinGIS.ShpfileType.SHP_POLYGON OrElse type = MapWinGIS.ShpfileType.SHP_POLYLINE Then shp.InsertPart(shp.numPoints, shp.NumParts)
                For Each xy As Double() In If(type = MapWinGIS.ShpfileType.SHP_POINT, p.Take(1), p)
                    shp.InsertPoint(New MapWinGIS.Point With {.x = xy(0), .y = xy(1)}, shp.numPoints)
                Next
                If type = MapWinGIS.ShpfileType.SHP_POINT Then Exit For
            Next
            ' Inserting at NumShapes appends, and the same index addresses that shape's cells.
            Dim index As Integer = sf.NumShapes
            sf.EditInsertShape(shp, index)
            For Each a As KeyValuePair(Of String, String) In f.Attributes
                ' Fields were inserted in names order, so the name's index is the field index.
                If names.Contains(a.Key) Then sf.EditCellValue(names.IndexOf(a.Key), index, Left(a.Value, maxLen))
            Next
        Next
        ' Ends editing and writes the shapes and the attribute table to disk.
        sf.StopEditingShapes(True, True)
        ' A .prj with the proj4 text goes beside the shapefile only when the SRS is one FindProj4
        ' knows.
        If m_MainPlugin.Comm.FindProj4(m_SRS) <> "" Then IO.File.WriteAllText(IO.Path.ChangeExtension(file, ".prj"), m_MainPlugin.Comm.FindProj4(m_SRS))
        Return file
    End Function
End Class
